Imports System.Web.Security
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Namespace DAL
''' <summary>
''' The teachers (DALIDENT.Professor) and their link to a user of the applications
''' (LigacaoUtilizadorProfessor). Part 004 adds its own teacher handling to this class.
''' </summary>
Public Class DocenteService

    Public Sub CriaLigacaoEntreUtilizadorEProfessor(pkuser As Integer, pkprof As Integer, user As String, ip As String)

        ' Removes every existing link for this professor and for this user first, so each ends up
        ' with exactly one link after the insert below.
        ApagaLigacaoPeloUtilizadorOuProfessor(pkprof, pkuser)
        Dim l As New LigacaoUtilizadorProfessor()
        l.Fk_Professor = pkprof
        l.Fk_Utilizador = pkuser
        l.Save(UtilService.BuildBy(user, ip, 50))

    End Sub

    Public Function VerificaSeDocenteTemUtilizador(pkProf As Integer) As Boolean
        If pkProf = 0 Then Return False
        Dim docsE As SubSonic.SqlQuery = DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).From(LigacaoUtilizadorProfessor.Schema).Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(pkProf)
        Dim l As List(Of Integer) = docsE.ExecuteDataSet().Tables(0).Distinct(Of Integer)(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador)
        ' Zero keys are dropped. Only the first linked user is checked, and a link to a user row
        ' that no longer exists counts as no user.
        l.RemoveAll(Function(x) x = 0)
        If Not l.HasItems Then Return False
        Return VerificaSePkUtilizadorExiste(l(0))
    End Function

    Public Function VerificaSePkUtilizadorExiste(ByVal pkUtilizador As Integer) As Boolean
        Using dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.SQL.BD.Inovar3, "SELECT PK_Utilizador FROM Utilizador WHERE PK_Utilizador = @pkUtilizador", MilaLia.Core.SQL.Parameter("pkUtilizador", pkUtilizador))
            Return dt.Rows.Count > 0
        End Using
    End Function

    Public Sub ApagaLigacaoPeloUtilizadorOuProfessor(pkProfessor As Integer, pkUtilizador As Integer)
        ' Also deletes links whose professor or user key is 0, so half-filled links are cleared
        ' together with those of either side.
        DB.Delete.From(LigacaoUtilizadorProfessor.Schema).Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor).In(0, pkProfessor).Or(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).In(0, pkUtilizador).Execute()
    End Sub

    ''' <summary>
    ''' Every field is overwritten from the DTO. The record is logged (D_Log) before and after the
    ''' save, so the log holds both states.
    ''' </summary>
    Public Function GravaDocente(ByVal docente As DTOProfessores, ByVal user As String, ByVal ip As String) As Integer
        Dim Log As New LogService
        Dim p As New DALIDENT.Professor(docente.PK_Professor)
        Dim antes As String = If(p.IsNew, "(novo)", DescreveDocente(p))
        p.Nome = docente.Nome
        p.NomeReduzido = docente.NomeReduzido
        p.NumeroContribuinte = docente.NumeroContribuinte
        p.Email = docente.Email
        p.Telefone = docente.Telefone
        p.NumID = docente.NumID
        p.Fk_Escola = docente.FK_Escola
        p.Apagado = docente.Apagado
        p.Fk_Pessoal = docente.FK_Pessoal
        p.ProfessorExternoEscola = docente.Professor_ExternoEscola
        p.NumeroDeProcesso = docente._NumeroProcesso
        p.Save(UtilService.BuildBy(user, ip, 50))
        Log.SaveLog("GRAVOU DOCENTE", ip, "Antes: " & antes & " # Depois: " & DescreveDocente(p), "", Nothing, user)
        Return p.Pk_Professor
    End Function

    Private Shared Function DescreveDocente(ByVal p As DALIDENT.Professor) As String
        Return "PK:" & p.Pk_Professor & "; Nome:" & p.Nome & "; NIF:" & p.NumeroContribuinte & "; NumID:" & p.NumID & "; Email:" & p.Email & "; Apagado:" & p.Apagado
    End Function

End Class
End Namespace
