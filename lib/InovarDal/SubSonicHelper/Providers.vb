Imports System.Configuration
Imports System.Data.SqlClient
Imports SubSonic

Namespace SubSonicHelper
''' <summary>
''' The SubSonic provider of each database. The generated records of each sub-namespace name one of these
''' (DALENSINOBASICO: SubSonicProviderEnsinoBasico, DALIDENT: SubSonicProviderIdentificacao, ...).
''' </summary>
Friend Module Providers

    ''' <summary>
    ''' Each value must match both the config's connection-string name and the literal the generated
    ''' records pass to DataService. AnoLectivo, for example, uses
    ''' "SubSonicProviderInovarRecorrente", the same as Recorrente. Renaming only one of them leaves
    ''' the two lookups pointing at different names.
    ''' </summary>
    Friend Const Basico As String = "SubSonicProviderEnsinoBasico"
    Friend Const Ident As String = "SubSonicProviderIdentificacao"
    Friend Const Profissional As String = "SubSonicProvider"
    Friend Const Recorrente As String = "SubSonicProviderInovarRecorrente"
    Friend Const Imagens As String = "SubSonicProviderImagens"
    Friend Const Contabilidade As String = "SubSonicProviderContabilidade"
    Friend Const Pessoal As String = "SubSonicProviderPessoal"
    Friend Const Vencimentos As String = "SubSonicProviderVencimentos"
    Friend Const Sase As String = "SubSonicProviderSase"
    Friend Const Efa As String = "SubSonicProviderEFA"
    Friend Const Misi As String = "SubSonicProviderMISI"
    Friend Const Sige As String = "SubSonicProviderSige"
    Friend Const WinGA As String = "SubSonicProviderWinGA"
    Friend Const Sinistros As String = "SubSonicProviderSinistros"
    Friend Const Utilizadores As String = "SubSonicProviderUtilizadores"

    ''' <summary>The provider's current connection string (its config entry unless one was set on it).</summary>
    Friend Function ConnectionString(provider As String) As String
        Return DataService.GetInstance(provider).DefaultConnectionString
    End Function

    Friend Function ConfiguredConnectionString(provider As String) As String
        ' The ConnectionStrings indexer returns Nothing for a name it lacks, which is why the
        ' explicit throw names the absent entry instead of failing later on a null reference.
        Dim setting = ConfigurationManager.ConnectionStrings(provider)
        If setting Is Nothing Then Throw New ConfigurationErrorsException("No connection string named '" & provider & "' in the program's config.")
        Return setting.ConnectionString
    End Function

    ''' <summary>
    ''' SqlConnectionStringBuilder also maps the Database keyword to InitialCatalog, so "Data
    ''' Source=srv;Database=Escola" returns "Escola". A malformed connection string makes the
    ''' builder throw ArgumentException.
    ''' </summary>
    Friend Function DatabaseName(provider As String) As String
        Return New SqlConnectionStringBuilder(ConnectionString(provider)).InitialCatalog
    End Function

End Module
End Namespace
