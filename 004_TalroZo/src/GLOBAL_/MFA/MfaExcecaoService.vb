Imports System.Data
Imports ServiceStack.OrmLite
Imports InovarDal
Imports InovarDal.UtilizadoresOrmModel
Imports TalroZo.GLOBAL_.MFA.MfaLogService

Namespace GLOBAL_.MFA
    ''' <summary>
    ''' Exemptions are soft-deleted through DeletedOn rather than removed, so every query here
    ''' filters on DeletedOn = Nothing to see only live rows.
    ''' </summary>
    Public Class MfaExcecaoService

        ''' <summary>
        ''' Verifica se o utilizador tem uma exceção activa para aceder a esta aplicação.
        ''' Exceções permitem um período de grace onde o utilizador pode aceder sem configurar MFA.
        ''' 
        ''' Nota: Do lado do cliente, o 2FA não pode ser registado a 1 hora anterior à validade da exceção.
        ''' Se um utilizador quiser aceder por 1 hora, a exceção deverá cobrir pelo menos 2 horas.
        ''' Isto garante que o utilizador possa ter acesso pelo menos 60 minutos qualquer que seja a altura em que inicia a sua actividade.
        ''' Validamos por: "DataExpiracao > DateTime.Now" 
        ''' </summary>
        Public Shared Function TemExcecaoActiva(idUtilizador As Integer) As Boolean
            ' An id of 0 returns False without opening a connection.
            If idUtilizador = 0 Then Return False
            Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                Return TemExcecaoActiva(db, idUtilizador)
            End Using
        End Function

        Public Shared Function TemExcecaoActiva(db As System.Data.IDbConnection, idUtilizador As Integer) As Boolean
            ' The time is read once so the query compares against a single instant; it is server
            ' local time, so DataExpiracao is compared as local time too.
            Dim now = DateTime.Now
            'NOTA: NOT Arquivado para manter as duas normas!
            Dim count = db.Count(Of UtilizadorMfaExcecao)(Function(x) x.FK_Utilizador = idUtilizador AndAlso
                x.DataExpiracao > now AndAlso
                x.DeletedOn = Nothing)
            ' Any live, unexpired row counts as active, so more than one such row still gives
            ' True.
            Return count > 0
        End Function

        ''' <summary>
        ''' Obtém a exceção activa de um utilizador (se existir).
        ''' Útil para mostrar informação sobre a exceção ao utilizador.
        ''' NOTA: NOT Arquivado para manter as duas normas!
        ''' </summary>
        Public Shared Function ObterExcecao(idUtilizador As Integer) As UtilizadorMfaExcecao
            If idUtilizador = 0 Then Return Nothing
            Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                Dim now = DateTime.Now
                Return db.FirstOrDefault(Of UtilizadorMfaExcecao)(Function(x) x.FK_Utilizador = idUtilizador AndAlso
                    x.DataExpiracao > now AndAlso
                    x.DeletedOn = Nothing)
            End Using
        End Function

        ''' <summary>
        ''' Concede uma nova exceção a um utilizador.
        ''' Se já existir uma exceção activa, será revogada antes de criar a nova.
        ''' </summary>
        ''' <param name="idUtilizador">ID do utilizador a conceder exceção</param>
        ''' <param name="dataExpiracao">Data até quando a exceção é válida. Validar em cliente: Y-1h.</param>
        ''' <param name="motivo">Motivo da exceção (para auditoria)</param>
        ''' <param name="concedidoPor">Quem está a conceder a exceção</param>
        ''' <param name="userAndIp">Quem está a conceder a exceção como (login,ip)</param>
        Public Shared Sub ConcederExcecao(idUtilizador As Integer, dataExpiracao As DateTime, motivo As String, concedidoPor As String, userAndIp As String)
            ' An id of 0 is ignored: nothing is revoked, inserted or logged.
            If idUtilizador = 0 Then Return
            Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                'Revoga exceção activa anterior se existir
                RevogarExcecaoInterno(db, idUtilizador, userAndIp, False)

                'Cria nova exceção
                Dim excecao As New UtilizadorMfaExcecao With {
                    .FK_Utilizador = idUtilizador,
                    .DataExpiracao = dataExpiracao,
                    .Motivo = motivo,
                    .ConcedidoPor = concedidoPor
                }
                ' dataExpiracao is stored as passed; a date already in the past creates a row that
                ' TemExcecaoActiva never counts.
                excecao.CreatedBy = userAndIp
                excecao.CreatedOn = DateTime.Now
                excecao.ModifiedBy = userAndIp
                excecao.ModifiedOn = DateTime.Now
                db.Insert(excecao)

                ' Log do evento
                MfaLogService.LogEvent(db, idUtilizador, "ExcecaoConcedida", True, Nothing, Nothing, $"Exceção concedida por {concedidoPor} até {dataExpiracao:dd/MM/yyyy HH:mm}. Motivo: {motivo}", Nothing)
            End Using
        End Sub

        ''' <summary>
        ''' Revoga a exceção activa de um utilizador.
        ''' </summary>
        Public Shared Sub RevogarExcecao(idUtilizador As Integer, userAndIp As String)
            If idUtilizador = 0 Then Return
            Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                RevogarExcecaoInterno(db, idUtilizador, userAndIp, True)
            End Using
        End Sub

        ''' <summary>
        ''' Shared by grant and revoke; registarLog decides whether an "ExcecaoRevogada" event is
        ''' written.
        ''' </summary>
        Private Shared Sub RevogarExcecaoInterno(db As System.Data.IDbConnection, idUtilizador As Integer, userAndIp As String, registarLog As Boolean)
            Dim now = DateTime.Now
            'Não necessariamente a mais recente!! A evitar!!,
            Dim ex As UtilizadorMfaExcecao = db.FirstOrDefault(Of UtilizadorMfaExcecao)(Function(x) x.FK_Utilizador = idUtilizador AndAlso
                                                                x.DeletedOn = Nothing)
            ' With no live exemption nothing is updated and no event is logged, even when
            ' registarLog is True.
            If ex Is Nothing Then Return

            ' The row stays in the table and is excluded from then on by the DeletedOn = Nothing
            ' filters.
            ex.DeletedBy = userAndIp
            ex.DeletedOn = now
            ex.ModifiedBy = userAndIp ' Update de ModifiedBy:
            ex.ModifiedOn = now       ' e ModifiedOn é obrigatório para que o AUTO sync funcione.
            db.Update(ex)

            If registarLog Then
                MfaLogService.LogEvent(db, idUtilizador, "ExcecaoRevogada", True, Nothing, Nothing, $"Exceção revogada por {userAndIp}", Nothing)
            End If
        End Sub

    End Class
End Namespace
