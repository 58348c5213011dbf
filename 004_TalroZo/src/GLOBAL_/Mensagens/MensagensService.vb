Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Mensagens
    ''' <summary>
    ''' The messages the programs send to their users' e-mail addresses.
    ''' </summary>
    Partial Public Class MensagensService

        ''' <summary>
        ''' Addresses that reach nobody: the placeholder that the user records get when a user has no
        ''' e-mail address, and the empty address. Kept in lower case.
        ''' </summary>
        Public Shared ReadOnly EMailsInvalidos As New List(Of String) From {"no.email@nowhere.com", ""}

        ''' <summary>The e-mail address of one user (an empty dictionary when the user has none).</summary>
        Public Shared Function DaEMailPeloIdUtilizador(idUtilizador As Integer) As Dictionary(Of Integer, String)
            Return DaEMailPeloIdUtilizador({idUtilizador})
        End Function

        ''' <summary>
        ''' The e-mail addresses of the users, by PK_Utilizador. Users that don't exist are absent;
        ''' repeated ids count once.
        ''' </summary>
        Public Shared Function DaEMailPeloIdUtilizador(idsUtilizador As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            Dim ids = idsUtilizador.Distinct().ToList()
            If Not ids.Any Then Return res

            Dim parametros = ids.Select(Function(id, i) SQL.Parameter("id" & i, id)).ToList()
            Dim strSql As String = "SELECT PK_Utilizador, Email FROM Utilizador WHERE PK_Utilizador IN (" &
                                   String.Join(", ", parametros.Select(Function(p) p.ParameterName)) & ")"

            For Each row As DataRow In SQL.Q(BdItem.UTILIZADORES_GALMELIO, strSql, parametros.First(), parametros.Skip(1).ToArray()).Rows
                res(DataRows.Try(row, "PK_Utilizador", 0)) = DataRows.Try(row, "Email", "")
            Next
            Return res
        End Function

    End Class
End Namespace
