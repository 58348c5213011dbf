' Two maintenance routines live here. SwitchDocente merges one teacher into another. It writes a
' log entry first, then checks whether the meeting-calendar table can be queried on cnnIdent. Next
' it stamps the original ID into the _Deleted columns, and only then rewrites the teacher foreign
' keys, as four batches split between cnn and cnnIdent. CorrigeFalhaNaIncriptacao is gated by the
' daily password from UtilService; it encrypts each user password shorter than 24 characters and
' writes all of them back in one batch.
Imports System.Web.Services.Protocols
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports BriteRix.DAL
Imports System.Data
Imports System.Util
Imports MilaLia.Core
Namespace DAL
Partial Public Class AuxiliosService

#Region "Auxilio: Mudar Docente de Livro/Sumários"
    ''' <summary>
    ''' Records IDProfessorOriginal in the _Deleted column of each row that holds it, then moves
    ''' every reference to IDProfessorOriginal onto IDProfessorFinal in both databases. For example,
    ''' with 12 and 40, each UPDATE rewrites a column value of 12 to 40 and leaves other teachers
    ''' untouched.
    ''' </summary>
    Public Sub SwitchDocente(ByVal IDProfessorOriginal As Integer, NomePOriginal As String, _
                             ByVal IDProfessorFinal As Integer, NomePFinal As String, _
                             ByVal IP As String, ByVal Utilizador As String)

        ' One string is reused for all four batches: each batch starts with "=" and grows with
        ' "+=", so nothing from a previous batch is carried into the next one.
        Dim sql As String = ""
        Dim oUtil As New UtilService
        Dim oLog As New LogService

        ' The log entry is saved before any UPDATE runs, so it is recorded even when a later batch
        ' throws. With IDs 12 and 40, its text names both teachers and PKOriginal:'12' and
        ' PKFinal:'40'.
        oLog.SaveLog("AUXILIO UNIFICOU DOCENTE", IP, "Unificou o Docente:'" & NomePOriginal & "' PKOriginal:'" & IDProfessorOriginal & "' com o Docente:'" & NomePFinal & "' PKFinal:'" & IDProfessorFinal & "'", "", Nothing, Utilizador)

        'BDIdent
        Dim bCalendario As Boolean = False
        ' Probe for the calendar table. Any exception from this query, for example when the table
        ' is absent on cnnIdent, leaves bCalendario False. The two calendar statements are then
        ' left out of both cnnIdent batches.
        Try
            ' The selected rows are discarded; only whether the call throws matters.
            UtilService.ExecuteSQL(cnnIdent, "SELECT * FROM P_CalendarioReunioesProfissional")
            bCalendario = True
        Catch ex As Exception
            bCalendario = False
        End Try

        'Marcar como Deleted
        ' Only the rows that still hold the original teacher are marked, before the moves below
        ' make them look like the final teacher's own rows.
        'BD1
        sql = "UPDATE A_FichaAlunoApoio SET FK_ProfessorApoio_Deleted = " & IDProfessorOriginal & _
        " WHERE (FK_ProfessorApoio_Deleted IS NULL AND FK_ProfessorApoio = " & IDProfessorOriginal & "); "
        sql += "UPDATE A_SumarioApoioApagado SET FK_Professor_Deleted = " & IDProfessorOriginal & _
                " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE A_SumarioApoioIndividual SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE D_CalendarioEpocaRecuperacao SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        ' Each role column has its own _Deleted partner, so one table can need two statements. A
        ' teacher who is both Presidente and Secretario of a row gets both partner columns
        ' stamped.
        sql += "UPDATE M_ActasDireccaoCurso SET FK_Presidente_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Presidente_Deleted IS NULL AND FK_Presidente = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_ActasDireccaoCurso SET FK_Secretario_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Secretario_Deleted IS NULL AND FK_Secretario = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_EquipaPedagogicaActas SET FK_Presidente_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Presidente_Deleted IS NULL AND FK_Presidente = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_EquipaPedagogicaActas SET FK_Secretario_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Secretario_Deleted IS NULL AND FK_Secretario = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_LinhaMatriculaRegistoAvaliacao SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaAlunoFCT SET FK_ProfessorOrientador_Deleted = " & IDProfessorOriginal & _
                " WHERE (FK_ProfessorOrientador_Deleted IS NULL AND FK_ProfessorOrientador = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaAlunoPAP SET FK_ProfessorOrientador_Deleted = " & IDProfessorOriginal & _
                " WHERE (FK_ProfessorOrientador_Deleted IS NULL AND FK_ProfessorOrientador = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaComportamentoAluno SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_ProfessorTurno SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        ' FK_ProfessorSubstitui is handled separately from FK_Professor on the same table, so the
        ' original teacher is caught both as the assigned and as the substituting teacher.
        sql += "UPDATE M_ProfessorTurno SET FK_ProfessorSubstitui_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_ProfessorSubstitui_Deleted IS NULL AND FK_ProfessorSubstitui = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_Turma SET FK_ProfessorDirectorCurso_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_ProfessorDirectorCurso_Deleted IS NULL AND FK_ProfessorDirectorCurso = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_Turma SET FK_ProfessorDirectorTurma_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_ProfessorDirectorTurma_Deleted IS NULL AND FK_ProfessorDirectorTurma = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorAgenda SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorCargaHoraria SET FK_Professor_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSinteses SET FK_Professor_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSintesesFaltas SET FK_ProfessorSintese_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_ProfessorSintese_Deleted IS NULL AND FK_ProfessorSintese = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumario SET FK_Professor_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioApagado SET FK_Professor_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioLog SET FK_Professor_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioLog SET FK_ProfessorInicial_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_ProfessorInicial_Deleted IS NULL AND FK_ProfessorInicial = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_SumarioDTurmaDCurso SET FK_Professor_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_Professor_Deleted IS NULL AND FK_Professor = " & IDProfessorOriginal & ") "
        ' This stamp batch must run before the moving batch on cnn. Once FK values are rewritten,
        ' the WHERE FK = original tests would match nothing and no row would be stamped.
        UtilService.ExecuteSQL(cnn, sql)

        'BDIdent
        sql = "UPDATE P_NotificacaoProfessor SET FK_ProfessorProfissional_Deleted = " & IDProfessorOriginal & _
              " WHERE (FK_ProfessorProfissional_Deleted IS NULL AND FK_ProfessorProfissional = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_NotificacaoProfessor SET FK_ProfessorDestinatarioProfissional_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_ProfessorDestinatarioProfissional_Deleted IS NULL AND FK_ProfessorDestinatarioProfissional = " & IDProfessorOriginal & "); "
        ' When the probe failed, the cnnIdent stamp batch holds only the two notification
        ' statements and ends with a trailing "; ".
        If bCalendario Then
            sql += "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorPresidente_Deleted = " & IDProfessorOriginal & _
               " WHERE (FK_ProfessorPresidente_Deleted IS NULL AND FK_ProfessorPresidente = " & IDProfessorOriginal & "); "
            sql += "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorSecretario_Deleted = " & IDProfessorOriginal & _
                  " WHERE (FK_ProfessorSecretario_Deleted IS NULL AND FK_ProfessorSecretario = " & IDProfessorOriginal & ") "
        End If
        ' Each ExecuteSQL call here is independent and this method opens no transaction. If a
        ' later batch throws, the batches already executed stay applied.
        UtilService.ExecuteSQL(cnnIdent, sql)

        'BD1
        sql = "UPDATE A_FichaAlunoApoio SET FK_ProfessorApoio = " & IDProfessorFinal & _
        " WHERE (FK_ProfessorApoio = " & IDProfessorOriginal & "); "
        ' The moving statements test only FK = original, not the _Deleted column, so every
        ' referencing row moves. Example: a row earlier moved from 7 to 12 has _Deleted 7 and FK
        ' 12. Moving 12 to 40 skips its stamp because _Deleted is not null, sets FK to 40 and
        ' keeps _Deleted at 7.
        sql += "UPDATE A_SumarioApoioApagado SET FK_Professor = " & IDProfessorFinal & _
                " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE A_SumarioApoioIndividual SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE D_CalendarioEpocaRecuperacao SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_ActasDireccaoCurso SET FK_Presidente = " & IDProfessorFinal & _
               " WHERE (FK_Presidente = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_ActasDireccaoCurso SET FK_Secretario = " & IDProfessorFinal & _
               " WHERE (FK_Secretario = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_EquipaPedagogicaActas SET FK_Presidente = " & IDProfessorFinal & _
               " WHERE (FK_Presidente = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_EquipaPedagogicaActas SET FK_Secretario = " & IDProfessorFinal & _
               " WHERE (FK_Secretario = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_LinhaMatriculaRegistoAvaliacao SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaAlunoFCT SET FK_ProfessorOrientador = " & IDProfessorFinal & _
                " WHERE (FK_ProfessorOrientador = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaAlunoPAP SET FK_ProfessorOrientador = " & IDProfessorFinal & _
                " WHERE (FK_ProfessorOrientador = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_MatriculaComportamentoAluno SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        ' Like the stamps, M_ProfessorTurno needs two statements, one per teacher column. After
        ' both run, a row where the original teacher filled both roles points to the final teacher
        ' twice.
        sql += "UPDATE M_ProfessorTurno SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_ProfessorTurno SET FK_ProfessorSubstitui = " & IDProfessorFinal & _
               " WHERE (FK_ProfessorSubstitui = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_Turma SET FK_ProfessorDirectorCurso = " & IDProfessorFinal & _
               " WHERE (FK_ProfessorDirectorCurso = " & IDProfessorOriginal & "); "
        sql += "UPDATE M_Turma SET FK_ProfessorDirectorTurma = " & IDProfessorFinal & _
               " WHERE (FK_ProfessorDirectorTurma = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorAgenda SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorCargaHoraria SET FK_Professor = " & IDProfessorFinal & _
               " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSinteses SET FK_Professor = " & IDProfessorFinal & _
              " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSintesesFaltas SET FK_ProfessorSintese = " & IDProfessorFinal & _
              " WHERE (FK_ProfessorSintese = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumario SET FK_Professor = " & IDProfessorFinal & _
              " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioApagado SET FK_Professor = " & IDProfessorFinal & _
              " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioLog SET FK_Professor = " & IDProfessorFinal & _
              " WHERE (FK_Professor = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_ProfessorSumarioLog SET FK_ProfessorInicial = " & IDProfessorFinal & _
              " WHERE (FK_ProfessorInicial = " & IDProfessorOriginal & "); "
        ' The last statement has no trailing separator; "; " appears only between statements in
        ' this batch.
        sql += "UPDATE P_SumarioDTurmaDCurso SET FK_Professor = " & IDProfessorFinal & _
              " WHERE (FK_Professor = " & IDProfessorOriginal & ") "
        ' The moves on cnn. The cnnIdent batch below is a separate call made only after this one
        ' returns.
        UtilService.ExecuteSQL(cnn, sql)

        'BDIdent
        ' These notification tables are reached through cnnIdent, not cnn.
        sql = "UPDATE P_NotificacaoProfessor SET FK_ProfessorProfissional = " & IDProfessorFinal & _
              " WHERE (FK_ProfessorProfissional = " & IDProfessorOriginal & "); "
        sql += "UPDATE P_NotificacaoProfessor SET FK_ProfessorDestinatarioProfissional = " & IDProfessorFinal & _
                 " WHERE (FK_ProfessorDestinatarioProfissional = " & IDProfessorOriginal & "); "
        ' Same probe result as the stamp batch, so calendar rows are moved exactly when they were
        ' stamped.
        If bCalendario Then
            sql += "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorPresidente = " & IDProfessorFinal & _
               " WHERE (FK_ProfessorPresidente = " & IDProfessorOriginal & "); "
            sql += "UPDATE P_CalendarioReunioesProfissional SET FK_ProfessorSecretario = " & IDProfessorFinal & _
                  " WHERE (FK_ProfessorSecretario = " & IDProfessorOriginal & ") "
        End If
        ' Final batch. If IDProfessorOriginal equals IDProfessorFinal, every UPDATE rewrites a
        ' value with itself, and only the _Deleted stamps actually change data.
        UtilService.ExecuteSQL(cnnIdent, sql)

    End Sub
#End Region

#Region "Auxilio: Corrige falha na incriptação de passwords"
    ''' <summary>
    ''' Returns a Portuguese status message rather than throwing for the expected cases: wrong daily
    ''' password, nothing to encrypt, or success. cnnU is the connection used for both the read and
    ''' the write, so the utilizador table must be reachable through it.
    ''' </summary>
    Public Function CorrigeFalhaNaIncriptacao(pw As String, cnnU As String) As String

        Dim oUtil As New UtilService
        ' The expected password is generated by UtilService on each call; this routine keeps no
        ' state of its own.
        Dim pwDia = oUtil.GeraPasswordDiaria

        ' Any mismatch returns before a query is made, so a wrong password never touches the
        ' database.
        If (pwDia <> pw) Then Return "Password inválida."

        ' Passwords shorter than 24 characters are treated as not yet encrypted. Rerunning is
        ' harmless only while each encrypted value is at least 24 characters; a shorter one would
        ' be selected and encrypted again.
        Dim dt = SQL.Q(cnnU, "select * from utilizador where len(password) < 24")


        ' With no candidate rows, nothing is written and the "already encrypted" message is
        ' returned.
        If (dt.Rows.Count = 0) Then
            Return "Todas as passwords já foram encriptadas."
        End If

        ' One UPDATE per selected row is collected so that all of them run in a single call at the
        ' end.
        Dim sqls As New List(Of String)

        For Each r As DataRow In dt.Rows

            Dim Pk = r.Try("Pk_Utilizador", 0)
            ' The stored value is taken as plain text and becomes the input to Encrypt below.
            Dim pwURow As String = r.Try("Password", "")

            ' Every row is encrypted with the same key, Ext.Keys.MembershipPasswordHash.
            Dim enc As String = pwURow.Encrypt(Ext.Keys.MembershipPasswordHash)

            ' The encrypted text is placed inside single quotes, and the row is found by its
            ' primary key, so duplicate passwords in different rows are still updated separately.
            sqls.Add("update utilizador set password = '" & enc & "' where pk_utilizador = " & Pk)

        Next

        ' Joining with ";" gives one batch: three rows become three UPDATEs separated by two
        ' semicolons. If this call throws, the exception leaves the function and no message is
        ' returned.
        SQL.X(cnnU, String.Join(";", sqls))

        ' Reached only after the batch call returns.
        Return "Auxilio executado com sucesso"
    End Function
#End Region

End Class
End Namespace
