' Static helpers over ASP.NET Membership and Roles: they check credentials, passing them to
' AuthHubClient when it is configured, and test whether a login holds an administrative or
' services role. They also look users up by email, login or numeric key, and list users with their
' display names or joined role text. Most user lookups go through I9Provider and GetUser. Numeric
' user ids come from ProviderUserKey, and 0 marks a login that did not resolve.
Imports System.Web.Security
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Public Class GalmelioMembership
    Inherits BriteRix.GalmelioMembership
    Public Const PasswordMask As String = "        "

    Public Shared Function IsProviderGalmelio() As Boolean
        ' True only when the default Membership provider's name equals PROVIDER_NAME.
        Return (Membership.Provider.Name = PROVIDER_NAME)
    End Function

    Public Shared Function ValidateUser(ByVal login As String, ByVal password As String) As Boolean
        ' When the hub is configured its answer is final, and Membership is not consulted even if
        ' the hub rejects the login.
        If MilaLia.Utilizadores.AuthHub.AuthHubClient.IsConfigured Then
            Return MilaLia.Utilizadores.AuthHub.AuthHubClient.ValidateUser(login, password)
        End If
        Return Membership.ValidateUser(login, password)
    End Function

    Public Shared Function ValidateUserIsAdminOrServices(ByVal login As String, ByVal password As String) As Boolean
        ' Roles are only read once the credentials have passed validation.
        If (Not ValidateUser(login, password)) Then
            Return False
        End If

        Dim userMembership As MembershipUser = GetUser(login)

        Dim userRoles As List(Of String) = Roles.GetRolesForUser(userMembership.UserName).ToList

        ' Upper-casing makes role matching case-insensitive on the user's side, but the enum
        ' descriptions are compared unchanged, so they match only if they are upper-case.
        Dim rolesUppercase As New List(Of String)
        userRoles.ForEach(Sub(x) rolesUppercase.Add(x.ToUpper))

        ' The double negation reduces to holding Administrador, Servicos or ADMINISTRATIVO. For
        ' example, the roles {"servicos"} give true when the Servicos description is "SERVICOS".
        Return (Not (Not rolesUppercase.Contains(AcessoMenusAlunos.Perfis.Administrador.GetDescription) AndAlso Not rolesUppercase.Contains(AcessoMenusAlunos.Perfis.Servicos.GetDescription)) OrElse rolesUppercase.Contains("ADMINISTRATIVO"))
    End Function

    Public Shared Function UserWithEmail(ByVal email As String) As String
        If (StringExt.NullOrWhiteSpace(email)) Then
            Return ""
        End If

        Dim total As Integer = 0
        ' Returns the first match from a page of up to 1000 users, or an empty string when there
        ' is no match. Which user comes first is decided by the provider.
        For Each user As MembershipUser In I9Provider.FindUsersByEmail(email, 0, 1000, total)
            Return user.UserName
        Next
        Return ""
    End Function

    Public Shared Function UsersWithEmail(ByVal email As String) As List(Of Object)
        Dim users As New List(Of Object)
        If (StringExt.NullOrWhiteSpace(email)) Then
            Return users
        End If

        Dim total As Integer = 0
        ' Collects the boxed ProviderUserKey of each match, capped at the first 1000.
        For Each user As MembershipUser In I9Provider.FindUsersByEmail(email, 0, 1000, total)
            users.Add(user.ProviderUserKey)
        Next
        Return users
    End Function

    Public Shared Function GetPkUtilizador(ByVal login As String) As Integer
        Dim user = GetUser(login)
        If (user Is Nothing) Then
            ' 0 stands for an unknown login, and GetPkUtilizadoresByRole filters on this.
            Return 0
        Else
            Return CInt(user.ProviderUserKey)
        End If
    End Function

    Public Shared Sub UpdateUser(ByVal user As MembershipUser)
        I9Provider.UpdateUser(user)
    End Sub

    Public Shared Function GetAllUsers() As MembershipUserCollection
        Dim totalRecords As Integer
        ' Only the first 10000 users are returned, and the total count written to totalRecords is
        ' discarded.
        Return I9Provider.GetAllUsers(0, 10000, totalRecords)
    End Function

    ''' <summary>
    ''' Get all users as pairs of [UserKey / Nome]
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllUsersIdName() As Dictionary(Of Integer, String)
        Dim userIds As New List(Of Integer)

        For Each x As Object In GetAllUsers()
            Dim user As MembershipUser = DirectCast(x, MembershipUser)
            If user Is Nothing Then
                Continue For
            End If
            userIds.Add((New GLOBAL_.UtilService).CInteger(CStr(user.ProviderUserKey)))
        Next

        If (userIds Is Nothing OrElse Not userIds.Any) Then
            Return New Dictionary(Of Integer, String)
        End If

        ' The name lookup gets distinct ids. Grouping before ToDictionary collapses repeated ids
        ' so that no duplicate key is added, and ids without a name map to "".
        Dim HashNomesUtilizadores = GLOBAL_.UtilizadorService.HashNomesUtilizadores(userIds.Select(Function(x) x).Distinct)
        Dim usersDictionary = userIds.Select(Function(x) x).GroupBy(Function(x) x).ToDictionary(Function(x) x.Key, Function(z) HashNomesUtilizadores.Try(z.Key, ""))
        Return usersDictionary
    End Function

    Public Shared Function GetAllUsersInRole(ByVal role As String) As IEnumerable(Of MembershipUser)
        Dim userNames As String() = Roles.GetUsersInRole(role)
        ' Evaluated lazily, so each enumeration calls GetUser once per name. Passing False leaves
        ' the users' last-activity time unchanged.
        Return userNames.Select(Function(x) I9Provider.GetUser(x, False))
    End Function

    Public Shared Sub DeleteUser(ByVal pkUtilizador As Integer)
        Dim user = GetUser(pkUtilizador)
        If user IsNot Nothing Then
            ' False leaves the user's related data in place.
            I9Provider.DeleteUser(user.UserName, False)
        End If
    End Sub

    ''' <summary>
    ''' Marked as an error, so any call to this method fails to compile.
    ''' </summary>
    <Obsolete("Usar MilaLia.Utilizadores", True)>
    Public Shared Sub ChangePassword(ByVal username As String, ByVal providerUserKey As String, ByVal newPassword As String, ByVal user As String, ByVal ip As String)
        Dim userAdmin = New MembershipRolesProfiles.UserAdministration(GetConnectionString([Shared].BdItem.Membership), Membership.ApplicationName, 1)
        userAdmin.ChangePassword(username, newPassword)

        Dim logUser = New EnsinoBasico.LogService(user, ip)
        logUser.SetLog("774B109E-6F26-4A88-9DFE-F4D7E7C6CF6A", "UserName:{0} ProviderUserKey:{1}".FormatWith(username, providerUserKey), Nothing, "")
    End Sub

    Public Shared Function GetRolesForUsers(ByVal idsUsers As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of String))
        Dim userAdmin = New MembershipRolesProfiles.UserAdministration(GetConnectionString([Shared].BdItem.Membership), I9Provider.ApplicationName, 1)
        ' Fetches roles for all ids in one call, keyed by user id.
        Return userAdmin.GetRolesForUsers(idsUsers)
    End Function

    Public Shared Function GetUsersWithRoles(ByVal getUserFullNameFunc As Func(Of Object, String), Optional ByVal idUtilizador As Integer? = Nothing) As List(Of MemberShipUserWithRoles)
        Dim users = New MembershipUserCollection()
        If idUtilizador IsNot Nothing Then
            users.Add(GetUser(idUtilizador.Value))
        Else
            users = GetAllUsers()
        End If

        Dim idsUsers As New List(Of Integer)
        For Each user As MembershipUser In users
            idsUsers.Add(TalroZo.EnsinoBasico.UtilService.CInteger(user.ProviderUserKey.ToString))
        Next

        ' A single batch role query serves every user. Users missing from the result get empty
        ' role text.
        Dim rolesForUsers = GetRolesForUsers(idsUsers)
        Dim result As New List(Of MemberShipUserWithRoles)
        For Each user As MembershipUser In users
            Dim idUtil = TalroZo.EnsinoBasico.UtilService.CInteger(user.ProviderUserKey.ToString)
            ' Roles are joined with ", ", so ["Admin","Servicos"] gives "Admin, Servicos".
            Dim rolesText = If(rolesForUsers.ContainsKey(idUtil), String.Join(", ", rolesForUsers(idUtil)), "")
            ' The delegate receives the raw ProviderUserKey. When no delegate is given, FullName
            ' is "".
            Dim fullName As String = If(getUserFullNameFunc Is Nothing, "", getUserFullNameFunc(user.ProviderUserKey))
            result.Add(New MemberShipUserWithRoles With {.User = user, .FullName = fullName, .Roles = rolesText})
        Next
        Return result
    End Function

    ''' <summary>
    ''' One row pairing a MembershipUser with a display name and comma-joined roles.
    ''' </summary>
    Public Class MemberShipUserWithRoles
        Public Property User As MembershipUser
        Public Property FullName As String
        Public Property Roles As String
    End Class

    Public Shared Function GetPkUtilizadoresByRole(ByVal role As String) As List(Of Integer)
        Dim userNames As String() = Roles.GetUsersInRole(role)
        Dim idsUtilizadores As IEnumerable(Of Integer) = userNames.Select(Function(login) GetPkUtilizador(login))
        ' Drops logins that GetPkUtilizador could not resolve, which it returns as 0.
        Return idsUtilizadores.Where(Function(id) id > 0).ToList
    End Function
End Class
