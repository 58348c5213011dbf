Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
Public Class SincronizarUtilizadoresPessoalService

    ''' <summary>
    ''' Builds the sync list of non-deleted staff rows for the given school, applying extra
    ''' existence and status filters only to rows flagged as teachers.
    ''' </summary>
    Public Function DaDocentesENDocentes(pkEscola As Integer) As List(Of DALDTOs.DTODocenteSinc)
        ' If creating a Pessoal record for key 0 throws, an empty list is returned and the staff
        ' query is never run.
        Try
            Dim pessoalTeste As New GalmelioDal.DALPESSOAL.Pessoal(0)
        Catch
            Return New List(Of DALDTOs.DTODocenteSinc)
        End Try

        ' Reads only rows whose Deleted column is 0, aliasing each column so the loop below can
        ' read it by the alias.
        Dim tabelaDr = DALPESSOAL.DB.Select(
            DALPESSOAL.Pessoal.Columns.Nome & " AS Nome",
            DALPESSOAL.Pessoal.Columns.Cf & " AS Cf",
            DALPESSOAL.Pessoal.Columns.EmailInstitucional & " AS Email",
            DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc",
            DALPESSOAL.Pessoal.Columns.TelemovelInstitucional & " AS TelemInst",
            DALPESSOAL.Pessoal.Columns.NumeroIdentificacao & " AS NumeroIdentificacao",
            DALPESSOAL.Pessoal.Columns.Docente & " Docente",
            DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores & " FK_Utilizador",
            DALPESSOAL.Pessoal.Columns.Activo & " Activo",
            DALPESSOAL.Pessoal.Columns.Deleted & " Apagado"
        ).From(DALPESSOAL.Pessoal.Schema) _
        .Where(DALPESSOAL.Pessoal.Columns.Deleted) _
        .IsEqualTo(0) _
        .ExecuteDataSet.Tables(0)

        Dim listaDocentes = New List(Of DALDTOs.DTODocenteSinc)

        Dim util As New UtilService
        Dim docService As New EnsinoBasico.DocenteService

        For Each dr As DataRow In tabelaDr.Rows
            With dr

                ' A missing identification number defaults to "0". Rows whose trimmed value
                ' util.Empty reports as empty are skipped.
                Dim numId = .Try(Of String)("NumeroIdentificacao", "0").Trim
                If util.Empty(numId) Then Continue For

                Dim novoDoc = New DALDTOs.DTODocenteSinc
                novoDoc.NumProc = dr("Numproc")
                novoDoc.Nome = CStr(dr("Nome")).Trim
                novoDoc.NIF = CStr(dr("Cf")).Trim
                novoDoc.EmailGalmelioPessoal = .Try("Email").Trim
                novoDoc.ContactosGalmelioPessoal = .Try("TelemInst").Trim
                novoDoc.NumeroIdentificacao = numId

                ' A row counts as a teacher only when the Docente column is exactly "S". A missing
                ' value defaults to "N".
                novoDoc.Docente = .Try(Of String)("Docente", "N") = "S"
                novoDoc.Activo = .Try(Of Boolean)("Activo", False)
                novoDoc.FK_Utilizador = .Try("FK_Utilizador", 0)
                novoDoc.PK_Escola = pkEscola

                ' For teachers, the Professor record is looked up by NIF, and IsNew means no match
                ' was found.
                If novoDoc.Docente Then
                    Dim prof As New DALIDENT.Professor(DALIDENT.Professor.Columns.NumeroContribuinte, novoDoc.NIF)
                    'Nao incluir se já está apagado
                    If Not prof.IsNew AndAlso prof.Apagado Then Continue For
                    'Nao incluir se está apagado ou não activo e não existe
                    Dim apagado = .Try(Of Boolean)("Activo", False) AndAlso Not .Try(Of Boolean)("Apagado", False)
                    ' The variable apagado is True when the row is active and not deleted. A
                    ' teacher with no existing Professor is kept only in that case.
                    If prof.IsNew AndAlso Not apagado Then Continue For

                    ' The teacher is dropped whenever this NIF check on the contributor number and
                    ' professor key returns True.
                    If docService.VerificaNumeroContribuinteDocente(novoDoc.NIF, prof.Pk_Professor) Then Continue For
                    ' CriarNovo is set only for teachers; non-teachers keep the DTO's default.
                    novoDoc.CriarNovo = prof.IsNew
                End If

                ' Non-teacher rows reach this line with none of the Professor checks applied.
                listaDocentes.Add(novoDoc)
            End With
        Next

        Return listaDocentes
    End Function

End Class
End Namespace
