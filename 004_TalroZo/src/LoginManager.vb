Imports InovarDal.DALIDENT
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports System.Web.Security

''' <summary>
''' Authenticates students through an external hub, LDAP or locally stored salted hashes, with a
''' fallback on the student's identity document. It also checks supervisor access and migrates
''' stored passwords into hashes. A successful login leaves the student in Ident.
''' </summary>
Public Class LoginManager

#Region "Propriedades"
    ''' <summary>
    ''' This stays Nothing until LoadSessionData runs after a successful login.
    ''' </summary>
    Private _Ident As GalmelioDal.DALIDENT.IdentAluno
    Public ReadOnly Property Ident() As IdentAluno
        Get
            Return _Ident
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Each call hashes at most 15 rows that have a Password but no SaltedHash. Updated rows no
    ''' longer match the filter, so repeated calls work through the table until the first query
    ''' comes back empty. The Password column itself is not changed.
    ''' </summary>
    Public Shared Sub MigrarPasswords()
        Dim sql1 = "Select top 15 PK_LoginDoAluno, Password FROM LoginDoAluno Where isnull(Password, '') <> '' and isnull(SaltedHash, '') = ''"
        Dim tbl = SQL.Q(BdItem.GalmelioIdentity, sql1, SQL.EmptyParam)
        If tbl.Rows.Count = 0 Then Return
        For Each row As DataRow In tbl.Rows
            Dim pk = row.Try("PK_LoginDoAluno", 0)
            Dim pass = row.Try("Password")
            Dim hashed = MembershipRolesProfiles.PasswordSecurity.PasswordStorage.CreateHash(pass)
            Dim sql2 = "UPDATE LoginDoAluno SET SaltedHash = @hashed where PK_LoginDoAluno = @pk "
            SQL.X(BdItem.GalmelioIdentity, sql2, SQL.Parameter(Of String)("@hashed", hashed), SQL.Parameter(Of Integer)("@pk", pk))
        Next

    End Sub
    ''' <summary>
    ''' Loads the student's LoginDoAluno by Fk_Aluno, or a new record if there is none. It sets the
    ''' login and a fresh hash, then saves. It returns True whenever Save does not throw.
    ''' </summary>
    Public Function TryChangePasswordAluno(alunoId As Integer, login As String, password As String, EnderecoIP As String) As Boolean
        Dim PasswordHash = MembershipRolesProfiles.PasswordSecurity.PasswordStorage.CreateHash(password)
        Dim dados As New LoginDoAluno(LoginDoAluno.Columns.Fk_Aluno, alunoId)
        dados.Fk_Aluno = alunoId
        dados.Login = login
        dados.SaltedHash = PasswordHash
        ' The audit user is the IP plus a 13-character suffix, cut to 50 characters. A
        ' 15-character IP gives 28 characters, which are kept whole.
        dados.Save(Left(EnderecoIP + "-Consulta2015", 50))
        Return True
    End Function

    ''' <summary>
    ''' Valida o o acesso para o aluno
    ''' </summary>
    ''' <remarks>verifica a password contra o hash guardado, com <seealso cref="MembershipRolesProfiles.PasswordSecurity.PasswordStorage.VerifyPassword"/>.</remarks>
    Private Shared Function ValidateUser(dados As LoginDoAluno, password As String) As Boolean
        ' Records without a SaltedHash, such as ones not yet migrated, always fail here.
        If dados Is Nothing Then Return False
        Dim passwordHash As String = dados.SaltedHash
        If String.IsNullOrEmpty(passwordHash) = False Then
            If MembershipRolesProfiles.PasswordSecurity.PasswordStorage.VerifyPassword(password, passwordHash) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks the credentials with the LDAP membership provider or with GalmelioMembership. It then
    ''' returns True only if the login has a profile whose upper-cased name is SUPERVISOR for
    ''' FK_Aplicacao 3.
    ''' </summary>
    Public Function IsAdmin(login As String, password As String, cnnstr As String) As Boolean
        Dim sPar As New SqlParameter("login", login)
        If UsaLdap() Then
            'ldap- verifica o login e password, consulta se tem perfi de supervirosr
            Dim ldapValidated = Membership.ValidateUser(login, password)
            If ldapValidated = False Then
                Return False
            Else
                Dim dt = SQL.Q(BdItem.Galmelio, "select Login from Utilizador join UtilizadorNoPerfil on PK_Utilizador = FK_Utilizador join PerfilDaAplicacao on FK_PerfilDaAplicacao = PK_PerfilDaAplicacao where upper(PerfilDaAplicacao.Nome) = 'SUPERVISOR' and FK_Aplicacao = 3 and Login = @login", sPar)
                Return dt.Rows.Count > 0
            End If

        Else
            ''Consulta à ligação galmelio
            If GalmelioMembership.ValidateUser(login, password) = False Then Return False
            Dim dt = SQL.Q(BdItem.Galmelio, "select Login from Utilizador join UtilizadorNoPerfil on PK_Utilizador = FK_Utilizador join PerfilDaAplicacao on FK_PerfilDaAplicacao = PK_PerfilDaAplicacao where upper(PerfilDaAplicacao.Nome) = 'SUPERVISOR'  and FK_Aplicacao = 3 and Login = @login ", sPar)
            Return dt.Rows.Count > 0
        End If

    End Function


    ''' <summary>
    ''' Returns True when the login is numeric and the student with that NumeroProcesso has a
    ''' non-empty OutroDocIdent, which is the value TryLoginWithOutroDocIdent compares.
    ''' </summary>
    Public Function StudentHasCredentialsToAuthenticate(login As String) As Boolean
        If IsNumeric(login) = False Then Return False
        Dim aluno As New IdentAluno(IdentAluno.Columns.NumeroProcesso, login)
        Dim util = New GLOBAL_.UtilService

        Return util.TryGetValue(aluno.OutroDocIdent, "") <> ""
    End Function

    ''' <summary>
    ''' The login table check runs first. Errado stops the login at once, so a rejected password on
    ''' an existing record never reaches the document fallback. Only NaoExiste falls through to it.
    ''' </summary>
    Public Function TryLogin(login As String, password As String) As Boolean
        Dim u As New Utils
        u.CheckTabelaLoginAunoExiste()
        Dim s = TryLoginWithCustomCredentials(login, password)
        If s = CostumLogin.Errado Then
            Return False
        ElseIf s = CostumLogin.Correto Then
            Return True
        ElseIf TryLoginWithOutroDocIdent(login, password) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The modes are tried in priority order: the auth hub if configured, then LDAP, then local
    ''' hashes. In the first two the password is checked externally, and the local record only links
    ''' the login to a student. In local mode a numeric login is treated as the process number.
    ''' </summary>
    Private Function TryLoginWithCustomCredentials(login As String, password As String) As CostumLogin
        Dim dados As LoginDoAluno
        Dim aluno As IdentAluno

        If (MilaLia.Utilizadores.AuthHub.AuthHubClient.IsConfigured) Then
            Dim validate = MilaLia.Utilizadores.AuthHub.AuthHubClient.ValidateUser(login, password)
            If validate = False Then
                Return CostumLogin.Errado
            End If
            dados = DB.Select.From(LoginDoAluno.Schema).Where(LoginDoAluno.Columns.Login).IsEqualTo(login).ExecuteSingle(Of LoginDoAluno)()
            If dados Is Nothing Then
                Return CostumLogin.NaoExiste
            End If

        ElseIf UsaLdap() Then
            Dim validate = Membership.ValidateUser(login, password)
            If validate = False Then
                Return CostumLogin.Errado
            End If
            dados = DB.Select.From(LoginDoAluno.Schema).Where(LoginDoAluno.Columns.Login).IsEqualTo(login).ExecuteSingle(Of LoginDoAluno)()
            If dados Is Nothing Then
                Return CostumLogin.NaoExiste
            End If
        Else
            If IsNumeric(login) Then
                Dim i As New IdentAluno(IdentAluno.Columns.NumeroProcesso, login)
                If i.IsNew Then Return CostumLogin.NaoExiste

                dados = DB.Select.From(LoginDoAluno.Schema).Where(LoginDoAluno.Columns.Fk_Aluno).IsEqualTo(i.Pk_IdentAluno).ExecuteSingle(Of LoginDoAluno)()
            Else
                dados = DB.Select.From(LoginDoAluno.Schema).Where(LoginDoAluno.Columns.Login).IsEqualTo(login).ExecuteSingle(Of LoginDoAluno)()
            End If
            If dados Is Nothing Then
                Return CostumLogin.NaoExiste
            End If
            Dim indent = ValidateUser(dados, password)
            If Not indent Then Return CostumLogin.Errado
        End If
        ' Every branch that reaches this line has a non-null record. A record pointing at a
        ' missing student still gives NaoExiste.
        aluno = New IdentAluno(dados.Fk_Aluno)
        If aluno.IsNew Then
            Return CostumLogin.NaoExiste
        Else
            LoadSessionData(aluno)
            Return CostumLogin.Correto
        End If
    End Function

    ''' <summary>
    ''' Compares the password with the student's OutroDocIdent, looked up by the numeric process
    ''' number, after removing spaces from both.
    ''' </summary>
    Private Function TryLoginWithOutroDocIdent(login As String, password As String) As Boolean
        If IsNumeric(login) = False Then Return False
        If Trim(password) = "" Then Return False

        Dim tabela = DB.Select(IdentAluno.Columns.OutroDocIdent, IdentAluno.Columns.Id_TipoDocIdent, IdentAluno.Columns.Pk_IdentAluno).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(login).ExecuteDataSet.Tables(0)
        If tabela.Rows.Count = 0 Then Return False

        Dim OutroDocIdent = tabela.Rows(0).Try(Of String)(IdentAluno.Columns.OutroDocIdent, "")
        Dim Pk_IdentAluno = tabela.Rows(0).Try(IdentAluno.Columns.Pk_IdentAluno, 0)
        Dim tipoDocIdent = tabela.Rows(0).Try(IdentAluno.Columns.Id_TipoDocIdent, 0)

        Dim pass1 = OutroDocIdent.Replace(" ", "")
        Dim pass2 = password.Replace(" ", "")

        Dim aluno As New IdentAluno(Pk_IdentAluno)

        ' For document type id 5, a value of 12 or more characters loses its last 4 before
        ' comparison. A 14-character value is compared on its first 10, so its last four may
        ' differ. Shorter values are compared whole.
        If tipoDocIdent = 5 Then
            Dim p1 = If(pass1.Length >= 12, pass1.Substring(0, pass1.Length - 4), pass1)
            Dim p2 = If(pass2.Length >= 12, pass2.Substring(0, pass2.Length - 4), pass2)
            If p1 = p2 Then
                LoadSessionData(aluno)
                Return True
            Else
                Return False
            End If
        Else
            If pass1 = pass2 Then
                LoadSessionData(aluno)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' This is True when a login record already exists for the student.
    ''' </summary>
    Private Function VerificaRegistoLoginAluno(idAluno As Integer) As Boolean
        Dim dados As New LoginDoAluno(LoginDoAluno.Columns.Fk_Aluno, idAluno)
        Return Not dados.IsNew
    End Function

    Private Sub LoadSessionData(id As IdentAluno)
        _Ident = id
    End Sub


    ''' <summary>
    ''' The mode is decided by the name of the configured default membership provider.
    ''' </summary>
    Private Function UsaLdap() As Boolean
        Return Membership.Provider.Name = "LdapMembershipProvider"
    End Function

    ''' <summary>
    ''' Correto means authenticated and Errado means the credentials were rejected. NaoExiste means
    ''' no matching record, which TryLogin treats as a cue to try the fallback.
    ''' </summary>
    Public Enum CostumLogin
        Correto
        Errado
        NaoExiste
    End Enum

End Class
