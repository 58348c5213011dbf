Imports System.Data
Imports ServiceStack.OrmLite
Imports InovarDal
Imports InovarDal.UtilizadoresOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports System.Web

Namespace GLOBAL_.MFA
    ''' <summary>
    ''' Builds one sheet row per user from three sources: profiles in the application, MFA
    ''' configuration and the last entry in the access-control table.
    ''' </summary>
    Public Class MfaExportService

        ''' <summary>
        ''' Estrutura para dados do utilizador: login e perfis
        ''' </summary>
        Private Class UtilizadorComPerfis
            Public Property Login As String
            Public Property Perfis As New List(Of PerfilUtilizador)
        End Class

        Private Class PerfilUtilizador
            Public Property IdPerfil As Integer
            Public Property NomePerfil As String
        End Class

        ''' <summary>
        ''' Exporta lista de utilizadores associados a uma aplicação em formato Excel.
        ''' Cada linha representa um utilizador com as seguintes colunas:
        ''' - Utilizador
        ''' - Perfis Associados
        ''' - MFA Ativo/Configurado
        ''' - Último Acesso
        ''' </summary>
        ''' <param name="idAplicacao">ID da aplicação (Galmelio=1, Prof=2, Escola=3, Aulas=4, Sase=5, Contabilidade=6)</param>
        ''' <returns>Bytes do ficheiro Excel ou Nothing se não houver utilizadores</returns>
        Public Shared Function ExportarUtilizadoresMfaExcel(ByVal idAplicacao As Integer) As Byte()
            ' A zero or negative id returns Nothing, the same result as an application with no
            ' users.
            If idAplicacao <= 0 Then Return Nothing

            ' Obter utilizadores com seus perfis
            Dim utilizadoresComPerfis = GetUtilizadoresComPerfis(idAplicacao)

            ' Because of the INNER JOINs, users with no profile in this application never appear
            ' in the export.
            If utilizadoresComPerfis Is Nothing OrElse utilizadoresComPerfis.Count = 0 Then
                Return Nothing
            End If

            ' Obter dados de MFA
            Dim mfaUtilizadores As Dictionary(Of Integer, UtilizadorMfa) = Nothing
            ' Loads every UtilizadorMfa row, not only this application's users, so the cost
            ' follows the size of the whole table.
            GetDadosMfa(mfaUtilizadores)

            ' Obter último acesso de cada utilizador
            Dim utilizadoresIds = utilizadoresComPerfis.Keys.ToList()
            Dim ultimoAcesso = GetUltimoAcesso(utilizadoresIds, idAplicacao)

            ' Construir DataTable para export
            Dim dt As DataTable = BuildDataTable(utilizadoresComPerfis, mfaUtilizadores, ultimoAcesso)

            Return TalroZoExtensions.ExportToNewByteXLSXArrayExcel(dt)
        End Function

        ''' <summary>
        ''' Obtém lista de utilizadores com seus perfis para uma aplicação específica.
        ''' </summary>
        Private Shared Function GetUtilizadoresComPerfis(ByVal idAplicacao As Integer) As Dictionary(Of Integer, UtilizadorComPerfis)
            Dim result As New Dictionary(Of Integer, UtilizadorComPerfis)

            ' Returns one row per user and profile pair; a user with two profiles yields two rows
            ' that are merged into one entry below.
            Dim query = "SELECT u.PK_Utilizador, u.Login, p.PK_PerfilDaAplicacao AS IdPerfil, p.Nome AS NomePerfil FROM Utilizador u INNER JOIN UtilizadorNoPerfil up ON u.PK_Utilizador = up.FK_Utilizador INNER JOIN PerfilDaAplicacao p ON up.FK_PerfilDaAplicacao = p.PK_PerfilDaAplicacao WHERE p.FK_Aplicacao = @idAplicacao ORDER BY u.Login, p.Nome"

            Using dt As DataTable = SQL.Q(BdItem.MembershipRolesProfiles, query, SQL.Parameter("idAplicacao", idAplicacao))
                For Each dr As DataRow In dt.Rows
                    Dim idUtilizador = dr.Try("PK_Utilizador", 0)
                    Dim login = dr.Try("Login", "")
                    Dim idPerfil = dr.Try("IdPerfil", 0)
                    Dim nomePerfil = dr.Try("NomePerfil", "")

                    If idUtilizador <= 0 Then Continue For

                    ' Rows arrive ordered by login, then profile name, so each user's profiles are
                    ' added in alphabetical order.
                    If Not result.ContainsKey(idUtilizador) Then
                        result(idUtilizador) = New UtilizadorComPerfis With {.Login = login}
                    End If

                    If idPerfil > 0 Then
                        result(idUtilizador).Perfis.Add(New PerfilUtilizador With {
                            .IdPerfil = idPerfil,
                            .NomePerfil = nomePerfil
                        })
                    End If
                Next
            End Using

            Return result
        End Function

        ''' <summary>
        ''' Obtém a configuração MFA de cada utilizador.
        ''' </summary>
        Private Shared Sub GetDadosMfa(ByRef mfaUtilizadores As Dictionary(Of Integer, UtilizadorMfa))
            Using db = UtilizadoresDataConnection.DBFactory.OpenDbConnection()
                ' ToDictionary throws if two rows share the same FK_Utilizador, which aborts the
                ' whole export.
                mfaUtilizadores = db.Select(Of UtilizadorMfa)().ToDictionary(Function(x) x.FK_Utilizador, Function(x) x)
            End Using
        End Sub

        ''' <summary>
        ''' Obtém o nome da tabela de controlo de acessos conforme a aplicação.
        ''' </summary>
        Private Shared Function GetTabelaControloAcessos(ByVal idAplicacao As Integer) As String
            ' Applications 1 and 4, and any unlisted id, use ControloAcessos, the same table as
            ' application 3.
            Select Case idAplicacao
                Case 2 : Return "ControloAcessosPessoal"
                Case 3 : Return "ControloAcessos"
                Case 5 : Return "ControloAcessosSase"
                Case 6 : Return "ControloAcessosContabilidade"
                Case Else : Return "ControloAcessos"
            End Select
        End Function

        ''' <summary>
        ''' Obtém o último acesso de cada utilizador da tabela ControloAcessos correspondente.
        ''' </summary>
        Private Shared Function GetUltimoAcesso(ByVal idsUtilizadores As List(Of Integer), ByVal idAplicacao As Integer) As Dictionary(Of Integer, DateTime)
            Dim result As New Dictionary(Of Integer, DateTime)

            If idsUtilizadores Is Nothing OrElse idsUtilizadores.Count = 0 Then Return result

            Dim tabelaCA = GetTabelaControloAcessos(idAplicacao)

            ' Fazer query em batches para limitar o tamanho da lista IN
            Dim batchSize = 1000
            ' With 2500 ids the loop runs at i = 0, 1000 and 2000, giving batches of 1000, 1000
            ' and 500.
            For i = 0 To idsUtilizadores.Count - 1 Step batchSize
                Dim batch = idsUtilizadores.Skip(i).Take(batchSize).ToList()
                ' The IN list is built from Integer values and the table name only from the fixed
                ' strings in GetTabelaControloAcessos.
                Dim idsStr = String.Join(", ", batch)

                Dim query = "SELECT FK_Utilizador, MAX(DataEntrada) AS UltimaEntrada FROM " & tabelaCA & " WHERE FK_Utilizador IN (" & idsStr & ") GROUP BY FK_Utilizador"

                Try
                    ' Any error in a batch is swallowed: users in that batch get an empty last
                    ' access and the remaining batches still run.
                    Using dt As DataTable = SQL.Q(BdItem.CONTROLO_ACESSOS, query, SQL.EmptyParam)
                        For Each dr As DataRow In dt.Rows
                            Dim idUtilizador = dr.Try("FK_Utilizador", 0)
                            Dim ultimaEntrada = dr.Try("UltimaEntrada", New DateTime(1900, 1, 1))

                            ' 1900-01-01 is the fallback when the value is missing, so those users
                            ' are left out and shown with a blank last access.
                            If idUtilizador > 0 AndAlso ultimaEntrada.Year > 1900 Then
                                result(idUtilizador) = ultimaEntrada
                            End If
                        Next
                    End Using
                Catch
                    ' Tabela pode não existir para algumas aplicações
                End Try
            Next

            Return result
        End Function

        ''' <summary>
        ''' Constrói o DataTable para export com todas as colunas necessárias.
        ''' </summary>
        Private Shared Function BuildDataTable(ByVal utilizadoresPerfis As Dictionary(Of Integer, UtilizadorComPerfis),
                                              ByVal mfaUtilizadores As Dictionary(Of Integer, UtilizadorMfa),
                                              ByVal ultimoAcesso As Dictionary(Of Integer, DateTime)) As DataTable
            Dim dt As New DataTable()

            dt.Columns.Add("Utilizador")
            dt.Columns.Add("Perfis Associados")
            dt.Columns.Add("MFA Ativo/Configurado")
            dt.Columns.Add("Último Acesso")

            ' Sorted again by login because dictionary order is not guaranteed; this uses the .NET
            ' string comparer, not the SQL collation.
            For Each kvp In utilizadoresPerfis.OrderBy(Function(x) x.Value.Login)
                Dim idUtilizador = kvp.Key
                Dim user = kvp.Value
                Dim perfis = String.Join(", ", user.Perfis.Select(Function(p) p.NomePerfil))

                ' Verificar MFA
                Dim mfaStatus = "Não"
                ' Users with no UtilizadorMfa row, or with IsEnabled False, show "Não"; enabled
                ' users show "Sim" plus the method in brackets when one is set.
                If mfaUtilizadores.ContainsKey(idUtilizador) Then
                    Dim mfa = mfaUtilizadores(idUtilizador)
                    If mfa.IsEnabled Then
                        Dim metodoStr = If(Not String.IsNullOrEmpty(mfa.MetodoMfa), " (" & mfa.MetodoMfa & ")", "")
                        mfaStatus = "Sim" & metodoStr
                    End If
                End If

                ' Obter último acesso formatado
                Dim ultimoAcessoStr = ""
                If ultimoAcesso.ContainsKey(idUtilizador) Then
                    ' Formatted as day/month/year and 24-hour time, matching the format used in
                    ' the grant log message.
                    ultimoAcessoStr = ultimoAcesso(idUtilizador).ToString("dd/MM/yyyy HH:mm")
                End If

                dt.Rows.Add(user.Login, perfis, mfaStatus, ultimoAcessoStr)
            Next

            Return dt
        End Function

    End Class

End Namespace
