Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace DataAcessFactorys

    ''' <summary>Whether a database of the school can be reached.</summary>
    Public Module Ligacoes

        ''' <summary>True when the config names the database's connection string and a connection to it opens.</summary>
        Public Function CanConnectTo(bd As BdItem) As Boolean
            Dim cs = SQL.GetConnectionString(bd)
            If String.IsNullOrWhiteSpace(cs) Then Return False
            Try
                Using c As New SqlConnection(cs)
                    c.Open()
                End Using
                Return True
            Catch ex As SqlException
                Return False
            Catch ex As InvalidOperationException
                Return False
            End Try
        End Function

    End Module

End Namespace
