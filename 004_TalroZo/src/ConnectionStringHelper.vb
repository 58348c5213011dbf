' Points the SubSonic provider SubSonicProviderContabilidade at a connection string built by
' GalmelioDal, after checking that the provider has a non-empty name; any failure reaches the
' caller.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Data.Common
Imports SubSonic

Public Class ConnectionStringHelper

    Public Shared Sub TrySetupConnection()
        Try
            Dim name As String = SubSonic.DataService.GetInstance("SubSonicProviderContabilidade").Name

            If (name Is Nothing = True OrElse name = "") Then
                Throw New Exception("There was an issue with the database provider configuration. Please check the settings.")
            End If
            Dim connString As String = GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionContabilidade()

            ' Queries through this provider pick up the built string once this call has run.
            SubSonic.DataService.GetInstance("SubSonicProviderContabilidade").SetDefaultConnectionString(connString)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
