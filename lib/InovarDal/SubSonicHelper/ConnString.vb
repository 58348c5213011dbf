Namespace SubSonicHelper
''' <summary>
''' The connection string of each database, read through its SubSonic provider, whose name is also the name of the
''' connection string in the running program's config (SubSonicProviderEnsinoBasico, SubSonicProviderIdentificacao, ...).
''' A module, so that files importing InovarDal.SubSonicHelper reach SubsonicProviderHelpers without ConnString.
''' </summary>
Public Module ConnString

    Public ReadOnly Property Basico As String
        Get
            Return SubsonicProviderHelpers.Basico
        End Get
    End Property

    Public Class SubsonicProviderHelpers

        Public Shared ReadOnly Property Basico As String
            Get
                Return Providers.ConnectionString(Providers.Basico)
            End Get
        End Property

        Public Shared ReadOnly Property Ident As String
            Get
                Return Providers.ConnectionString(Providers.Ident)
            End Get
        End Property

        Public Shared ReadOnly Property Profissional As String
            Get
                Return Providers.ConnectionString(Providers.Profissional)
            End Get
        End Property

        Public Shared ReadOnly Property Recorrente As String
            Get
                Return Providers.ConnectionString(Providers.Recorrente)
            End Get
        End Property

        Public Shared ReadOnly Property Imagens As String
            Get
                Return Providers.ConnectionString(Providers.Imagens)
            End Get
        End Property

        Public Shared ReadOnly Property Pessoal As String
            Get
                Return Providers.ConnectionString(Providers.Pessoal)
            End Get
        End Property

        Public Shared ReadOnly Property VencimentosP As String
            Get
                Return Providers.ConnectionString(Providers.Vencimentos)
            End Get
        End Property

        Public Shared ReadOnly Property Sase As String
            Get
                Return Providers.ConnectionString(Providers.Sase)
            End Get
        End Property

        Public Shared ReadOnly Property Efa As String
            Get
                Return Providers.ConnectionString(Providers.Efa)
            End Get
        End Property

        Public Shared ReadOnly Property Misi As String
            Get
                Return Providers.ConnectionString(Providers.Misi)
            End Get
        End Property

        Public Shared ReadOnly Property Sige As String
            Get
                Return Providers.ConnectionString(Providers.Sige)
            End Get
        End Property

        Public Shared ReadOnly Property WinGA As String
            Get
                Return Providers.ConnectionString(Providers.WinGA)
            End Get
        End Property

        Public Shared ReadOnly Property Sinistros As String
            Get
                Return Providers.ConnectionString(Providers.Sinistros)
            End Get
        End Property

        ''' <summary>
        ''' The users' database as the config names it. Read from the config each time, not from the provider, so that
        ''' a default connection string set on the provider later does not feed back into this one.
        ''' </summary>
        Public Shared Function BuildConnectionUtilizadores() As String
            Return Providers.ConfiguredConnectionString(Providers.Utilizadores)
        End Function

        ''' <summary>The accounting database as the config names it (ConnectionStringHelper then sets it on the provider).</summary>
        Public Shared Function BuildConnectionContabilidade() As String
            Return Providers.ConfiguredConnectionString(Providers.Contabilidade)
        End Function

    End Class

End Module
End Namespace
