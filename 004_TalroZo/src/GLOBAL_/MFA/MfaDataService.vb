Imports InovarDal
Imports InovarDal.UtilizadoresOrmModel
Imports ServiceStack.OrmLite
Imports System.Data
Imports System.Security.Cryptography
Imports i9.Services.Encryption
Imports InovarDal.GlobalInfo
Imports i9.Services.CredentialManager
Imports TalroZo.EnsinoBasico
Namespace GLOBAL_.MFA
''' <summary>
''' Shared helpers over the UtilizadorMfa table. Each public call without a connection opens its
''' own, and the overloads that take an IDbConnection let a caller reuse one.
''' </summary>
Public Class MfaDataService

    ''' <summary>
    ''' Métodos MFA suportados
    ''' </summary>
    Public Class MetodoMfaConst
        ''' <summary>
        ''' These values are the ones stored in MetodoMfa, but the methods below write the literals
        ''' "App" and "Email" directly. Any rename must change both.
        ''' </summary>
        Public Const App As String = "App"
        Public Const Email As String = "Email"
    End Class

    ''' <summary>
    ''' Verifica se uma pessoa tem MFA ativo
    ''' </summary>
    ''' <param name="idUtilizador">id da pessoa</param>
    ''' <returns>true se tem MFA ativo</returns>
    ''' <remarks></remarks>
    Public Shared Function HasMfaEnabled(ByVal idUtilizador As Integer) As Boolean

        ' For an Integer, comparing to Nothing means comparing to 0, so id 0 counts as no user.
        ' Returning Nothing from a Boolean function yields False.
        If idUtilizador = Nothing Then
            Return Nothing
        End If

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            ' Any enabled row counts, so one enabled row for the user is enough.
            Dim countMfa As Int64 = db.Count(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador AndAlso x.IsEnabled = True)

            Return (countMfa > 0)
        End Using
    End Function

	''' <summary>
    ''' Retorna se um utilizador tem forçado o uso de MFA
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <returns>true se forçado o uso de MFA</returns>
    ''' <remarks></remarks>
    Public Shared Function ForceMfaEnabled(ByVal idUtilizador As Integer, idAplicacao As Integer) As Boolean
		
		' The result is False when MFA is already on, because Nothing becomes False for a Boolean.
		' Otherwise it is whether the application requires MFA, so True means the user still has
		' to set it up.
		Dim MFA_ativo = HasMfaEnabled(idUtilizador)

		
		Dim ObrigatorioMFA As Boolean = MfaConfigService.ObrigatorioUsarMFA(idAplicacao, idUtilizador)
		

		  ' utilizador não pode ter MFA pois não consegue trabalhar nas aplicacoes onde é obrigatório 
        Return If(MFA_ativo = True, Nothing, ObrigatorioMFA)


    End Function

    ''' <summary>
    ''' Gera uma chave de criptografia aleatória única para o utilizador
    ''' </summary>
    ''' <returns>Chave única para o utilizador</returns>
    Private Shared Function GenerateEncryptionKey() As String

        Dim AESKey As String = ""
        Using aesAlg As Aes = Aes.Create()
            ' A 128-bit key is 16 bytes, which Base64 turns into 24 characters ending in "==".
            aesAlg.KeySize = 128
            aesAlg.GenerateKey()
            AESKey = Convert.ToBase64String(aesAlg.Key)
        End Using

        Return AESKey
    End Function

    ''' <summary>
    ''' Ativa MFA para uma pessoa, guarda chave secreta
    ''' </summary>
    ''' <param name="idUtilizador">id da pessoa</param>
    ''' <param name="secretKey">chave secreta</param>
    ''' <param name="user">user para auditoria</param>
    ''' <param name="metodoMfa">método MFA escolhido (App ou Email)</param>
    ''' <remarks></remarks>
    Public Shared Sub SaveSecretKey(ByVal idUtilizador As Integer, ByVal secretKey As String, user As String, ip As String, Optional metodoMfa As String = "App")

        ' Id 0 returns before the secret check, so id 0 with an empty secret does not throw.
        If idUtilizador = Nothing Then
            Return
        End If

        If String.IsNullOrEmpty(secretKey) Then
            Throw New ArgumentException("Secret key não pode ser vazia")
        End If

        Dim userAndIp As String = UtilService.BuildBySubSonic(user, ip, 250)

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            SaveSecretKey(db, idUtilizador, secretKey, userAndIp, ip, metodoMfa)
        End Using

    End Sub

    ''' <summary>
    ''' Configura método MFA como Email (sem chave secreta TOTP, reutiliza registro existente)
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <param name="user">user para auditoria</param>
    ''' <param name="ip">ip do utilizador</param>
    ''' <remarks></remarks>
    Public Shared Sub SaveEmailMethod(ByVal idUtilizador As Integer, user As String, ip As String)
        If idUtilizador = Nothing Then
            Return
        End If

        Dim userAndIp As String = UtilService.BuildBySubSonic(user, ip, 250)

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            ' The lookup ignores IsEnabled, so a disabled record is reused instead of adding a
            ' second row for the user.
            Dim registeredUser = db.FirstOrDefault(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador)

            If registeredUser IsNot Nothing Then
                ' Utilizador já tem registo MFA - reativar para Email
                registeredUser.MetodoMfa = "Email"
                ' Clearing both keys makes GetSecretKey return Nothing for Email users. A later
                ' switch to App generates a fresh encryption key.
                registeredUser.SecretKey = ""
                registeredUser.EncryptionKey = ""
                registeredUser.IsEnabled = True
                registeredUser.ActivatedAt = DateTime.Now
                registeredUser.ModifiedBy = userAndIp
                registeredUser.ModifiedOn = DateTime.Now
                db.Update(registeredUser)
                MfaLogService.LogEvent(db, idUtilizador, "Reactivate", True, ip, Nothing, "MFA configurado via Email (reativação)")
            Else
                ' Utilizador sem registo - criar novo
                Dim newUserMfa As New UtilizadorMfa()
                newUserMfa.FK_Utilizador = idUtilizador
                newUserMfa.SecretKey = ""
                newUserMfa.EncryptionKey = ""
                newUserMfa.MetodoMfa = "Email"
                newUserMfa.IsEnabled = True
                newUserMfa.ActivatedAt = DateTime.Now
                newUserMfa.CreatedBy = userAndIp
                newUserMfa.CreatedOn = DateTime.Now
                newUserMfa.ModifiedBy = userAndIp
                newUserMfa.ModifiedOn = DateTime.Now
                db.Insert(newUserMfa)
                MfaLogService.LogEvent(db, idUtilizador, "Setup", True, ip, Nothing, "MFA configurado via Email (setup inicial)")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Obtém o método MFA de um utilizador
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <returns>Método MFA (App ou Email)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMetodoMfa(ByVal idUtilizador As Integer) As String
        ' "App" is the default for id 0, for no enabled record, and for a blank MetodoMfa.
        If idUtilizador = Nothing Then
            Return "App"
        End If

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            Dim mfaRecord = db.FirstOrDefault(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador AndAlso x.IsEnabled = True)
            If mfaRecord Is Nothing OrElse String.IsNullOrWhiteSpace(mfaRecord.MetodoMfa) Then
                Return "App"
            End If
            Return mfaRecord.MetodoMfa
        End Using
    End Function

    ''' <summary>
    ''' Ativa MFA para uma pessoa, guarda chave secreta
    ''' </summary>
    ''' <param name="db">connecao database</param>
    ''' <param name="idUtilizador">id da pessoa</param>
    ''' <param name="secretKey">chave secreta</param>
    ''' <param name="userAndIp">user e ip para auditoria</param>
    ''' <remarks></remarks>
    Private Shared Sub SaveSecretKey(ByVal db As IDbConnection, ByVal idUtilizador As Integer, ByVal secretKey As String, userAndIp As String, ip As String, Optional metodoMfa As String = "App")

        If idUtilizador = Nothing Then
            Return
        End If


        ' verifica se já tem chave
        Dim logEventName As String
        ' This matches enabled and disabled records alike, so re-enabling keeps the same row.
        Dim registeredUser = db.FirstOrDefault(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador)

        If registeredUser IsNot Nothing Then

            ' get ou criar chave de encriptação única para o utilizador
            Dim userEncryptionKey As String
            ' An empty key appears after the Email method or on an older row. An existing key is
            ' kept so the stored secret stays readable with it.
            If String.IsNullOrEmpty(registeredUser.EncryptionKey) Then
                ' Gerar nova chave para este utilizador
                userEncryptionKey = GenerateEncryptionKey()
                registeredUser.EncryptionKey = userEncryptionKey
            Else
                ' Usar chave existente do utilizador
                userEncryptionKey = registeredUser.EncryptionKey
            End If

            ' Encriptar secret key com chave única do utilizador
            Dim aesCred As New AESEncryption(userEncryptionKey, System.Security.Cryptography.CipherMode.CBC, 256, 128, System.Security.Cryptography.PaddingMode.PKCS7)
            ' The secret is encrypted with the key kept in EncryptionKey of this same record.
            ' GetSecretKey decrypts with that column, so changing it without re-encrypting makes
            ' the secret unreadable.
            registeredUser.SecretKey = aesCred.Encrypt(secretKey)
            registeredUser.MetodoMfa = metodoMfa
            registeredUser.IsEnabled = True
            registeredUser.ActivatedAt = DateTime.Now
            registeredUser.ModifiedBy = userAndIp
            registeredUser.ModifiedOn = DateTime.Now
            db.Update(registeredUser)
            logEventName = "Reactivate"

        Else
            ' Gerar chave única para novo utilizador
            Dim userEncryptionKey As String = GenerateEncryptionKey()
            Dim aesCred As New AESEncryption(userEncryptionKey, System.Security.Cryptography.CipherMode.CBC, 256, 128, System.Security.Cryptography.PaddingMode.PKCS7)
            Dim encryptedSecret As String = aesCred.Encrypt(secretKey)

            Dim newUserMfa As New UtilizadorMfa()
            newUserMfa.FK_Utilizador = idUtilizador
            newUserMfa.SecretKey = encryptedSecret
            newUserMfa.EncryptionKey = userEncryptionKey
            newUserMfa.MetodoMfa = metodoMfa
            newUserMfa.IsEnabled = True
            newUserMfa.ActivatedAt = DateTime.Now
            newUserMfa.CreatedBy = userAndIp
            newUserMfa.CreatedOn = DateTime.Now
            newUserMfa.ModifiedBy = userAndIp
            newUserMfa.ModifiedOn = DateTime.Now

            db.Insert(newUserMfa)

            logEventName = "Setup"

        End If
        ' The log is written only after the insert or update returns. A failing write therefore
        ' leaves no "Setup" or "Reactivate" entry.
        MfaLogService.LogEvent(db, idUtilizador, logEventName, True, ip, Nothing, "MFA configurado com sucesso")

    End Sub

    ''' <summary>
    ''' Obtém chave secreta do utilizador
    ''' </summary>
    ''' <param name="idUtilizador">id da pessoa</param>
    ''' <returns>chave secreta</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSecretKey(ByVal idUtilizador As Integer) As String

        If idUtilizador = Nothing Then
            Return Nothing
        End If

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            Return GetSecretKey(db, idUtilizador)

        End Using
    End Function

    ''' <summary>
    ''' Obtém chave secreta do utilizador
    ''' </summary>
    ''' <param name="db">conexão à db</param>
    ''' <param name="idUtilizador">id da pessoa</param>
    ''' <remarks></remarks>
    Public Shared Function GetSecretKey(ByVal db As IDbConnection, ByVal idUtilizador As Integer) As String

        ' This check is repeated because this overload is public and can be called directly with a
        ' connection.
        If idUtilizador = Nothing Then
            Return Nothing
        End If

            Dim registeredUser = db.FirstOrDefault(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador AndAlso x.IsEnabled = True)
            ' Nothing covers both a user without enabled MFA and a user on the Email method, whose
            ' EncryptionKey is empty.
            If registeredUser Is Nothing Then
                Return Nothing
            ElseIf String.IsNullOrEmpty(registeredUser.EncryptionKey) Then
                ' Não existe chave de encriptação registada então não retorna chave
                Return Nothing
            Else
            ' Descriptar secret key usando chave específica do utilizador
            Dim aesCred As New AESEncryption(registeredUser.EncryptionKey, System.Security.Cryptography.CipherMode.CBC, 256, 128, System.Security.Cryptography.PaddingMode.PKCS7)
            Return aesCred.Decrypt(registeredUser.SecretKey)
            End If

    End Function

    ''' <summary>
    ''' Remove MFA de um utilizador
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <param name="user">user para auditoria</param>
    ''' <param name="ip">ip do utilizador</param>
    Public Shared Sub RemoveMfa(ByVal idUtilizador As Integer, user As String, ip As String)

        If idUtilizador = Nothing Then
            Return
        End If

        Dim userAndIp As String = UtilService.BuildBySubSonic(user, ip, 250)

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
            RemoveMfa(db, idUtilizador, userAndIp, ip)
        End Using

    End Sub

    ''' <summary>
    ''' Remove MFA de um utilizador
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <param name="userAndIp">user e ip para auditoria</param>
    Public Shared Sub RemoveMfa(ByVal db As IDbConnection, ByVal idUtilizador As Integer, userAndIp As String, Optional ip As String = Nothing)

        If idUtilizador = Nothing Then
            Return
        End If

        ' Only the IsEnabled column is written, on every row of the user. SecretKey and
        ' EncryptionKey stay, so a later SaveSecretKey reuses the same encryption key.
        db.UpdateOnly(New UtilizadorMfa With {.IsEnabled = False}, Function(x) x.IsEnabled, Function(x) x.FK_Utilizador = idUtilizador)
        ' "Disable" is logged even when no row matched the user.
        MfaLogService.LogEvent(db, idUtilizador, "Disable", True, ip, Nothing, "MFA desativado pelo utilizador")

    End Sub

    ''' <summary>
    ''' Obtém o registo MFA ativo do utilizador
    ''' </summary>
    ''' <param name="idUtilizador">id do utilizador</param>
    ''' <remarks></remarks>
    Public Shared Function GetMfaInfo(ByVal idUtilizador As Integer) As UtilizadorMfa

        If idUtilizador = Nothing Then
            Return Nothing
        End If

        Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()

            ' A disabled record gives Nothing here, the same as having none.
            Return db.FirstOrDefault(Of UtilizadorMfa)(Function(x) x.FK_Utilizador = idUtilizador AndAlso x.IsEnabled = True)

        End Using
    End Function

End Class
End Namespace
