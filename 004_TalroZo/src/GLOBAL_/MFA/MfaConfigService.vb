Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.UtilizadoresDataConnection
Imports InovarDal.UtilizadoresOrmModel
Imports ServiceStack.OrmLite
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico

Namespace GLOBAL_.MFA

Public Class MfaConfigService

#Region "Configuração de perfis - Autenticação MFA Obrigatória"

    ''' <summary>
    ''' Verifica se um perfil está configurado para exigir autenticação com dois fatores (MFA = Multi-Factor Authentication)
    ''' </summary>
    ''' <param name="idPerfil">Perfil a verificar</param>
    ''' <returns>True se o perfil está configurado para obrigar a autenticação MFA</returns>
    Public Shared Function IsPerfilMfaObrigatorio(idPerfil As Integer) As Boolean
        ' Ids <= 0 are not mandatory, and the database is not queried.
        If idPerfil <= 0 Then
            Return False
        End If

        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()

            ' A row with IsObrigatorio False counts the same as no row at all.
            Dim resultado As MfaPerfilObrigatorio = db.FirstOrDefault(Of MfaPerfilObrigatorio) _
                (Function(x As MfaPerfilObrigatorio) (x.IdPerfil = idPerfil AndAlso x.IsObrigatorio = True))

            Return resultado IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Obtém todos os registos existentes
    ''' </summary>
    ''' <returns>Lista dos registos de perfis configurados nas definições de MFA</returns>
    Public Shared Function GetAllPerfisConfigurados() As List(Of MfaPerfilObrigatorio)

        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()

            Dim resultado As List(Of MfaPerfilObrigatorio) = db.Select(Of MfaPerfilObrigatorio)()

            ' The rows are sorted in memory by IdPerfil.
            Return resultado.OrderBy(Function(x As MfaPerfilObrigatorio) x.IdPerfil).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Obtém todos os IDs dos perfis que têm MFA configurado como Obrigatório
    ''' </summary>
    ''' <returns>Lista de IDs dos perfis que têm MFA obrigatório</returns>
    Public Shared Function GetPerfisComMfaObrigatorio() As List(Of Integer)
        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            Dim resultado As List(Of MfaPerfilObrigatorio) = db.Select(Of MfaPerfilObrigatorio) _
                (Function(x) x.IsObrigatorio = True)

            Return resultado.Select(Function(x) x.IdPerfil).OrderBy(Function(x) x).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Returns the sorted ids of the profiles of idAplicacao that are flagged as mandatory.
    ''' </summary>
    Public Shared Function GetPerfisComMfaObrigatorio(idAplicacao As Integer, idUser As Integer) As List(Of Integer)
        '1. Obter o perfis que estão assinalados como com autenticação forte
        '2. Obter os perfis configrados do utilizador e que estão na aplicação SAI

        Dim ListaFinalPerfisObrigatorios As List(Of Integer) = New List(Of Integer)
        ' If the profile query fails, the error is passed on to the caller.
        Dim perfisObrigatoriosDaAplicacao As IEnumerable(Of Integer) = GetAllPerfisDisponiveis(idAplicacao).Select(Function(x) x.Id)
        Dim perfisDaAplicacao As IEnumerable(Of Integer) = GetAllPerfisDisponiveis(idAplicacao).Select(Function(z) z.Id)

        ' 1. Select the perfis que são obrigatorios
        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            ' Only flagged profiles that also belong to idAplicacao are kept. A profile flagged in
            ' another application is ignored here. The ids are sorted ascending.
            Dim resultadosOrigatorios As List(Of Integer) = db.Select(Of MfaPerfilObrigatorio) _
                (Function(x) x.IsObrigatorio = True AndAlso perfisObrigatoriosDaAplicacao.Contains(x.IdPerfil)) _
                    .Select(Function(x) x.IdPerfil) _
                    .OrderBy(Function(x) x).ToList()

            ListaFinalPerfisObrigatorios.AddRange(resultadosOrigatorios)

        End Using


        Return ListaFinalPerfisObrigatorios

    End Function


    ''' <summary>
    ''' Verifica se o utilizador tem MFA obrigatório na aplicação SAI
    ''' 1. Verificar se o peril é obrigatório no SAI
    ''' 2. Verificar se o utilizador/perfil pertence à aplicação SAI associado
    ''' Considera que o utilizador é obritaório
    ''' </summary>
    ''' <param name="idAplicacao">Recomendável utilizar o 5</param>
    ''' <param name="idUser"></param>
    ''' <returns></returns>
    Public Shared Function ObrigatorioUsarMFA(idAplicacao As Integer, idUser As Integer) As Boolean

        Dim lstPerfisComMfa As List(Of Integer) = GetPerfisComMfaObrigatorio(idAplicacao, idUser)
        Dim lstIdsUser As List(Of Integer) = {idUser}.ToList

        Dim lstPerfisUser As List(Of Integer) = GetIdsPerfilAplicacao(idUser, idAplicacao)

        ' The user must hold at least one profile that is both flagged as mandatory and belongs to
        ' idAplicacao. An empty list on either side gives False. Example: flagged {3, 7} and user
        ' profiles {7, 9} give {7}, so True.
        Dim FinalPerfisUsers As IEnumerable(Of Integer) = lstPerfisComMfa.Intersect(lstPerfisUser)
        Return FinalPerfisUsers.Any()

    End Function

    ''' <summary>
    ''' Marca/desmarca um perfil como obrigatório no uso de Autenticação MFA
    ''' </summary>
    ''' <param name="idPerfil"></param>
    ''' <param name="isObrigatorio"></param>
    Public Shared Sub SetPerfilMfaObrigatorio(idPerfil As Integer, isObrigatorio As Boolean, user As String, ip As String)

        If idPerfil <= 0 Then
            Throw New ArgumentException("ID do perfil inválido")
        End If

        ' The same audit string goes into CreatedBy and ModifiedBy.
        Dim userCreated As String = UtilService.BuildBySubSonic(user, ip, 250)

        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()

            ' This is an upsert keyed by IdPerfil. If several rows share the profile, only the
            ' first one found is updated.
            Dim perfil As MfaPerfilObrigatorio = db.FirstOrDefault(Of MfaPerfilObrigatorio) _
                (Function(x As MfaPerfilObrigatorio) x.IdPerfil = idPerfil)

            If perfil IsNot Nothing Then
                ' Unchecking keeps the row with IsObrigatorio False. Only RemovePerfilConfig
                ' deletes the row.
                perfil.IsObrigatorio = isObrigatorio
                perfil.ModifiedBy = userCreated
                perfil.ModifiedOn = DateTime.Now
                db.Update(perfil)
            Else
                Dim novoPerfil As New MfaPerfilObrigatorio
                novoPerfil.IdPerfil = idPerfil
                novoPerfil.IsObrigatorio = isObrigatorio
                novoPerfil.CreatedBy = userCreated
                ' The timestamps use server local time, not UTC.
                novoPerfil.CreatedOn = DateTime.Now
                novoPerfil.ModifiedBy = userCreated
                novoPerfil.ModifiedOn = DateTime.Now
                db.Insert(novoPerfil)
            End If
        End Using

    End Sub

    Public Shared Sub RemovePerfilConfig(idPerfil As Integer)

        ' Invalid ids are ignored here, while SetPerfilMfaObrigatorio throws for them.
        If idPerfil <= 0 Then
            Return
        End If

        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            ' This deletes every row of the profile, including any duplicates.
            db.Delete(Of MfaPerfilObrigatorio) _
                (Function(x As MfaPerfilObrigatorio) x.IdPerfil = idPerfil)
        End Using
    End Sub


    Public Shared Function GetAllPerfisDisponiveis() As List(Of PerfilInfo)
        Dim listaPerfis As List(Of PerfilInfo) = New List(Of PerfilInfo)
        Try

            Dim strSql As String = "SELECT DISTINCT PerfilDaAplicacao.Pk_PerfilDaAplicacao, PerfilDaAplicacao.Nome "
            ' There is no application filter, so profiles of all applications appear. The same
            ' name can show up more than once with different ids.
            strSql &= " FROM Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
            strSql &= " ORDER BY PerfilDaAplicacao.Nome"

            Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.MembershipRolesProfiles, strSql, MilaLia.Core.SQL.EmptyParam)

            For Each dr As DataRow In dt.Rows
                Dim id As Integer = dr.Try("Pk_PerfilDaAplicacao", 0)
                Dim nome As String = dr.Try("Nome", "")

                ' Rows whose id reads as 0 or whose name is blank are left out.
                If id > 0 AndAlso Not String.IsNullOrWhiteSpace(nome) Then
                    listaPerfis.Add(New PerfilInfo With {.Id = id, .Nome = nome})
                End If
            Next
        Catch ex As Exception
        End Try

        Return listaPerfis
    End Function

    ''' <summary>
    ''' The result is filtered to one application and sorted by name. A query error is passed on
    ''' to the caller.
    ''' </summary>
    Public Shared Function GetAllPerfisDisponiveis(idAplicacao As Integer) As List(Of PerfilInfo)
        Dim listaPerfis As List(Of PerfilInfo) = New List(Of PerfilInfo)
        Try

            Dim strSql As String = "SELECT DISTINCT PerfilDaAplicacao.Pk_PerfilDaAplicacao, PerfilDaAplicacao.Nome "
            strSql &= " FROM Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
            ' The application id is passed as a parameter, not concatenated into the SQL.
            strSql &= " WHERE Aplicacao.PK_Aplicacao = @PkAplicacao "
            strSql &= " ORDER BY PerfilDaAplicacao.Nome"

            Dim param As SqlClient.SqlParameter = MilaLia.Core.SQL.Parameter("PkAplicacao", idAplicacao)

            Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.MembershipRolesProfiles, strSql, param)

            For Each dr As DataRow In dt.Rows
                Dim id As Integer = dr.Try("Pk_PerfilDaAplicacao", 0)
                Dim nome As String = dr.Try("Nome", "")

                If id > 0 AndAlso Not String.IsNullOrWhiteSpace(nome) Then
                    listaPerfis.Add(New PerfilInfo With {.Id = id, .Nome = nome})
                End If
            Next
        Catch ex As Exception
            Throw
        End Try

        Return listaPerfis
    End Function

    Public Shared Function GetIdsPerfilAplicacao(idUtilizador As Integer, idAplicacao As Integer) As List(Of Integer)
        Dim lstPerfis As New List(Of Integer)

        Dim paramUtilizador As SqlClient.SqlParameter = MilaLia.Core.SQL.Parameter("PkUtilizador", idUtilizador)
        Dim paramPkAplicacao As SqlClient.SqlParameter = MilaLia.Core.SQL.Parameter("PkAplicacao", idAplicacao)

        ' There is no DISTINCT, so a profile can repeat. Intersect in ObrigatorioUsarMFA removes
        ' the duplicates.
        Using dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.MembershipRolesProfiles,
             "SELECT FK_PerfilDaAplicacao FROM UtilizadorNoPerfil INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao " &
             "WHERE FK_Utilizador  = @PkUtilizador  and FK_Aplicacao = @PkAplicacao ", paramUtilizador, {paramPkAplicacao})

            For Each dr As DataRow In dt.Rows
                ' A null value becomes 0 and is still added. It can never match a mandatory id,
                ' because GetAllPerfisDisponiveis drops ids <= 0.
                Dim idPer As Integer = dr.Try("FK_PerfilDaAplicacao", 0)
                lstPerfis.Add(idPer)
            Next
        End Using

        Return lstPerfis
    End Function


    ''' <summary>
    ''' Indica se existe uma decisão global para um perfil (EventType = 'DecisaoGlobal')
    ''' </summary>
    ''' <param name="idPerfil">ID do PerfilDaAplicacao</param>
    ''' <returns></returns>
    Public Shared Function ExisteDecisaoGlobalPerfil(idPerfil As Integer) As Boolean
        If idPerfil <= 0 Then
            Return False
        End If

        Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()

            ' Only log rows with EventType 'DecisaoGlobal' and no DeletedOn are counted.
            ' Soft-deleted decisions do not count.
            Dim totalDecisoes As Long = db.SqlScalar(Of Long)("SELECT COUNT(1) FROM UtilizadorMfaLog WHERE EventType = @eventType AND FK_Perfil = @idPerfil AND DeletedOn IS NULL",
                                                             New With {.eventType = "DecisaoGlobal", .idPerfil = idPerfil})

            Return totalDecisoes > 0
        End Using
    End Function

    ''' <summary>
    ''' Obtém o id de um PerfilDaAplicacao para a aplicação de definição de perfis a partir do nome do perfil.
    ''' - Esta função é normalmente utilizada porque na interface MFA os perfis são expostos com o seu nome e não com o id
    ''' - O Parametro idAplicação é necessário, porque existem perfis de aplicação com o mesmo display name
    ''' </summary>
    ''' <param name="nomePerfil"></param>
    ''' <returns></returns>
    Public Shared Function GetIdPerfilPorNome(idAplicacao As Integer, nomePerfil As String) As Integer
        ' 0 means "not found", both for invalid input and for a name that does not match.
        If idAplicacao <= 0 OrElse String.IsNullOrWhiteSpace(nomePerfil) Then
            Return 0
        End If

        Dim lista As List(Of PerfilInfo) = GetAllPerfisDisponiveis(idAplicacao)

        ' The name is compared without regard to case. If two profiles differ only in case, the
        ' first one in the SQL ORDER BY Nome wins.
        Dim info As PerfilInfo = lista.FirstOrDefault(Function(p) String.Equals(p.Nome, nomePerfil, StringComparison.OrdinalIgnoreCase))

        Return If(info Is Nothing, 0, info.Id)

    End Function

#End Region

End Class

End Namespace
