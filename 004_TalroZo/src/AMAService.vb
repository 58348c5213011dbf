' Looks up a guardian's email and a user id by NIF, and keeps a small AMAConfig record in
' ModelPersister under a fixed key. Each lookup queries the main tables first. It falls back to a
' second data source only when the first result is empty and the matching SubSistema flag is on.
' SetConfig loads the existing record or a new one, overwrites all three fields and upserts it.
Imports InovarDal.DALIDENT

Public Class AMAService


    Private Shared KEY As String = "AMACONFIG_KEY"

    Public Shared Function GetEmailEEByNif(nif As String) As String
        Dim emailEE = DB.Select(EncarregadoEducacao.Columns.Email).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Nif).IsEqualTo(nif).ExecuteScalar(Of String)
        ' Null, empty and whitespace-only results all trigger the fallback, but only when the
        ' professional subsystem is present.
        If String.IsNullOrWhiteSpace(emailEE) AndAlso SubSistema.TemProfissional Then
            emailEE = DB.Select(BriteRix.DAL.EncarregadoEducacao.Columns.Email).From(BriteRix.DAL.EncarregadoEducacao.Schema).Where(BriteRix.DAL.EncarregadoEducacao.Columns.Nif).IsEqualTo(nif).ExecuteScalar(Of String)
        End If
        Return emailEE
    End Function

    Public Shared Function GetIdUtilizadorByNif_ProfessoresENaoDocentes(nif As String) As Integer
        Dim idUt As Integer = DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).From(LigacaoUtilizadorProfessor.Schema).
            InnerJoin(Professor.Pk_ProfessorColumn, LigacaoUtilizadorProfessor.Fk_ProfessorColumn).
            Where(Professor.Columns.NumeroContribuinte).IsEqualTo(nif).ExecuteScalar(Of Integer)
        ' A zero id is treated as not found. Staff are searched only if the personnel subsystem is
        ' present.
        If idUt = 0 AndAlso SubSistema.TemPessoal Then
            ' Restricts matches to staff records that are not deleted, are active and are marked
            ' non-teaching ("N"), matched on Cf against the NIF.
            idUt = GalmelioDal.DALPESSOAL.DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).From(GalmelioDal.DALPESSOAL.Pessoal.Schema).
                Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
                And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("N").And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf).IsEqualTo(nif).ExecuteScalar(Of Integer)
        End If
        Return idUt
    End Function

    Public Shared Function GetConfigOrNew() As AMAConfig
        Return ModelPersister.GetModelOrNew(Of AMAConfig)(KEY)
    End Function

    Public Shared Sub SetConfig(ativo As Boolean, url As String, clientId As String)
        ' Starting from the stored record keeps the call usable even before any config exists.
        Dim model = GetConfigOrNew()
        model.Ativo = ativo
        model.Url = url
        model.ClientId = clientId

        ' A fresh Guid is passed on every save, while the key is the same KEY constant that
        ' GetConfigOrNew reads with.
        ModelPersister.UpsertWithKeySuplement(model, Guid.NewGuid, KEY)
    End Sub


    Public Class AMAConfig
        Property Ativo As Boolean
        Property Url As String
        Property ClientId As String
    End Class
End Class
