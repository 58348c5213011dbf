Imports System.Web.Security

''' <summary>
''' The users of the applications, kept by the membership provider named PROVIDER_NAME in the
''' program's config. Part 004 adds the rest of its user handling to this class.
''' </summary>
Public Class GalmelioMembership
    Public Const PROVIDER_NAME As String = "GalmelioMiretecMembershipProvider"
    ''' <summary>
    ''' Resolved once per process; every lookup and change here goes through this named
    ''' provider, whichever provider is the default.
    ''' </summary>
    Protected Shared ReadOnly I9Provider As MembershipProvider = Membership.Providers(PROVIDER_NAME)

    Public Shared Function GetUser(ByVal login As String) As MembershipUser
        Return I9Provider.GetUser(login, False)
    End Function

    Public Shared Function GetUser(ByVal userId As Integer) As MembershipUser
        Return I9Provider.GetUser(userId, False)
    End Function

    Public Shared Function CreateUser(ByVal login As String, ByVal password As String, ByVal email As String) As MembershipUser
        Dim status As MembershipCreateStatus
        ' A Nothing email is stored as ""; the question and answer are empty and the account
        ' starts approved. A status other than Success is thrown as a MembershipCreateUserException.
        Dim result = I9Provider.CreateUser(login, password, If(email Is Nothing, "", email), "", "", True, Nothing, status)
        If status <> MembershipCreateStatus.Success Then Throw New MembershipCreateUserException(status)
        Return result
    End Function

End Class
