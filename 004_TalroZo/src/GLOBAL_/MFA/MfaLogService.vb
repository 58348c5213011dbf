Imports InovarDal
Imports InovarDal.UtilizadoresOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite
Imports System.Data

Namespace GLOBAL_.MFA
    ''' <summary>
    ''' Serviço para gestão de logs de autenticação MFA (auditoria e rate limiting)
    ''' </summary>
    Public Class MfaLogService

        ''' <summary>
        ''' Regista um evento MFA no log (login bem-sucedido/falhado, setup, disable, reactivate)
        ''' </summary>
        Public Shared Sub LogEvent(idUtilizador As Integer,
                                   eventType As String,
                                   success As Boolean,
                                   Optional ipAddress As String = Nothing,
                                   Optional userAgent As String = Nothing,
                                   Optional notes As String = Nothing,
                                   Optional fkPerfil As Integer? = Nothing)
            ' A zero id means no user, so the event is dropped before any connection is opened.
            If idUtilizador = 0 Then Exit Sub

            ' Each call opens its own connection, so this insert never joins a caller's
            ' transaction. Callers inside a transaction should use the overload that takes a
            ' connection.
            Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                LogEvent(db, idUtilizador, eventType, success, ipAddress, userAgent, notes, fkPerfil)
            End Using
        End Sub

        ''' <summary>
        ''' Regista um evento MFA com uma ligação existente (para uso dentro de transações)
        ''' </summary>
        Public Shared Sub LogEvent(db As IDbConnection,
                                   idUtilizador As Integer,
                                   eventType As String,
                                   success As Boolean,
                                   Optional ipAddress As String = Nothing,
                                   Optional userAgent As String = Nothing,
                                   Optional notes As String = Nothing,
                                   Optional fkPerfil As Integer? = Nothing)
            ' Same zero-id guard, since callers can reach this overload directly.
            If idUtilizador = 0 Then Exit Sub

            Dim logEntry As New UtilizadorMfaLog() With {
                .FK_Utilizador = idUtilizador,
                .FK_Perfil = fkPerfil,
                .EventType = eventType,
                .Success = success,
                .IpAddress = ipAddress,
                .UserAgent = userAgent,
                .Notes = notes,
                .LogDate = DateTime.Now
            }

            ' The log row is written before LastUsedAt is touched. If the update then fails, the
            ' event stays recorded unless the caller's transaction rolls back.
            db.Insert(logEntry)

            ' Atualizar LastUsedAt quando login bem-sucedido
            If eventType = "Login" AndAlso success Then
                ' Only a successful "Login" event stamps LastUsedAt, and only on this user's
                ' UtilizadorMfa rows. If the user has none, nothing changes. Both dates use local
                ' time, which is also what CountRecentFailures compares against.
                db.UpdateOnly(New UtilizadorMfa With {.LastUsedAt = DateTime.Now},
                              Function(x) x.LastUsedAt,
                              Function(x) x.FK_Utilizador = idUtilizador)
            End If
        End Sub

        ''' <summary>
        ''' Regista uma tentativa de login MFA (sucesso ou falha)
        ''' </summary>
        Public Shared Sub LogLoginAttempt(idUtilizador As Integer, success As Boolean, Optional ipAddress As String = Nothing, Optional userAgent As String = Nothing)
            ' The "Login" event type is the one that drives the LastUsedAt update, so it must
            ' match the string tested in LogEvent.
            LogEvent(idUtilizador, "Login", success, ipAddress, userAgent)
        End Sub

        ''' <summary>
        ''' Regista a configuração/ativação do MFA
        ''' </summary>
        Public Shared Sub LogSetup(idUtilizador As Integer, Optional ipAddress As String = Nothing, Optional notes As String = "MFA ativado")
            LogEvent(idUtilizador, "Setup", True, ipAddress, notes:=notes)
        End Sub

        ''' <summary>
        ''' Regista a desativação do MFA
        ''' </summary>
        Public Shared Sub LogDisable(idUtilizador As Integer, Optional ipAddress As String = Nothing, Optional notes As String = "MFA desativado")
            LogEvent(idUtilizador, "Disable", True, ipAddress, notes:=notes)
        End Sub

        ''' <summary>
        ''' Regista a reativação do MFA
        ''' </summary>
        Public Shared Sub LogReactivate(idUtilizador As Integer, Optional ipAddress As String = Nothing, Optional notes As String = "MFA reativado")
            LogEvent(idUtilizador, "Reactivate", True, ipAddress, notes:=notes)
        End Sub

        ''' <summary>
        ''' Obtém os logs MFA mais recentes de um utilizador.
        ''' Por omissão, os logs de decisões globais de perfis são excluídos.
        ''' </summary>
        Public Shared Function GetRecentLogs(idUtilizador As Integer,
                                             Optional top As Integer = 10,
                                             Optional incluirDecisaoGlobal As Boolean = False) As List(Of UtilizadorMfaLog)
            If idUtilizador = 0 Then Return New List(Of UtilizadorMfaLog)

            Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                ' Every log row of the user is loaded, then filtered, sorted and capped in memory,
                ' so the cost grows with the user's whole history. A top of zero or less returns
                ' an empty list.
                Dim logs = db.Select(Of UtilizadorMfaLog)(Function(x) x.FK_Utilizador = idUtilizador)
                If Not incluirDecisaoGlobal Then
                    logs = logs.Where(Function(x) x.EventType <> "DecisaoGlobal").ToList()
                End If
                Return logs.
                    OrderByDescending(Function(x) x.LogDate).
                    Take(top).
                    ToList()
            End Using
        End Function

        ''' <summary>
        ''' Consulta global de auditoria: retorna todos os logs MFA decisão global do sistema.
        ''' </summary>
        Public Shared Function GetLogsDecisaoGlobal() As List(Of UtilizadorMfaLog)
            Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                ' Unlike GetRecentLogs, this skips rows with a DeletedOn value and is neither
                ' limited to one user nor capped in count.
                Dim logsGlobais = db.SqlList(Of UtilizadorMfaLog)(
                    "SELECT * FROM UtilizadorMfaLog WHERE EventType = @eventType AND DeletedOn IS NULL ORDER BY LogDate DESC",
                    New With {.eventType = "DecisaoGlobal"})
                Return logsGlobais
            End Using
        End Function

        ''' <summary>
        ''' Obtém os logins de múltiplos utilizadores numa única query.
        ''' </summary>
        ''' <param name="ids">IDs dos utilizadores</param>
        ''' <returns>Dicionário ID utilizador -> Login</returns>
        Public Shared Function GetLoginsUtilizadores(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim resultado As New Dictionary(Of Integer, String)()
            If ids Is Nothing Then Return resultado

            ' Ids of zero or below are dropped and duplicates removed. For example, {3, 0, 3, -1}
            ' becomes {3}, so the IN list holds only positive integers.
            Dim idsValidos = ids.Where(Function(x) x > 0).Distinct().ToList()
            If Not idsValidos.Any() Then Return resultado

            ' The ids go into the SQL text as integer text, e.g. "3,7,12", rather than as
            ' parameters.
            Dim idsIn = String.Join(",", idsValidos.Select(Function(x) x.ToString()))

            Using dt As DataTable = SQL.Q(BdItem.MembershipRolesProfiles,
                $"SELECT PK_Utilizador, Login FROM Utilizador WHERE PK_Utilizador IN ({idsIn})",
                SQL.EmptyParam)

                For Each row As DataRow In dt.Rows
                    ' A row whose id cannot be read becomes 0 and is skipped, and a missing login
                    ' becomes an empty string. Requested ids with no matching row are absent from
                    ' the dictionary.
                    Dim idUtilizador As Integer = row.Try("PK_Utilizador", 0I)
                    Dim login As String = row.Try("Login", "")
                    If idUtilizador > 0 Then
                        resultado(idUtilizador) = login
                    End If
                Next
            End Using

            Return resultado
        End Function

        ''' <summary>
        ''' Conta tentativas de login falhadas recentes (para rate limiting)
        ''' </summary>
        Public Shared Function CountRecentFailures(idUtilizador As Integer, Optional hours As Integer = 1) As Integer
            If idUtilizador = 0 Then Return 0

            Using db As IDbConnection = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                ' With hours = 1 at 14:20 local time, the cutoff is 13:20. Failed events of every
                ' type are counted, not only "Login". Zero or negative hours move the cutoff to
                ' now or later.
                Dim cutoffDate = DateTime.Now.AddHours(-hours)
                Return CInt(db.Count(Of UtilizadorMfaLog)(Function(x) x.FK_Utilizador = idUtilizador AndAlso
                                                                   x.Success = False AndAlso
                                                                   x.LogDate >= cutoffDate))
            End Using
        End Function

    End Class
End Namespace
