Namespace SubSonicHelper
''' <summary>
''' The database name (Initial Catalog) of each provider's connection string, for SQL that reaches across databases
''' ("{db}.dbo.I_IdentAluno").
''' </summary>
Public Class DataBaseName

    ''' <summary>
    ''' Inside this class the name SubsonicProviderHelpers binds to the nested class below, not to
    ''' the one in ConnString, so this returns the identification database's catalog name rather
    ''' than its connection string.
    ''' </summary>
    Public Shared ReadOnly Property Ident As String
        Get
            Return SubsonicProviderHelpers.Ident
        End Get
    End Property

    ''' <summary>
    ''' Each property parses its provider's current connection string on every read, so a connection
    ''' string set on the provider at run time changes the name returned.
    ''' </summary>
    Public Class SubsonicProviderHelpers

        Public Shared ReadOnly Property Basico As String
            Get
                ' With a Basico connection string holding "Initial Catalog=Escola", this returns
                ' "Escola", ready to be placed in "Escola.dbo.Tabela".
                Return Providers.DatabaseName(Providers.Basico)
            End Get
        End Property

        Public Shared ReadOnly Property Ident As String
            Get
                Return Providers.DatabaseName(Providers.Ident)
            End Get
        End Property

        Public Shared ReadOnly Property Profissional As String
            Get
                Return Providers.DatabaseName(Providers.Profissional)
            End Get
        End Property

        Public Shared ReadOnly Property Recorrente As String
            Get
                Return Providers.DatabaseName(Providers.Recorrente)
            End Get
        End Property

        Public Shared ReadOnly Property Pessoal As String
            Get
                Return Providers.DatabaseName(Providers.Pessoal)
            End Get
        End Property

        Public Shared ReadOnly Property Efa As String
            Get
                Return Providers.DatabaseName(Providers.Efa)
            End Get
        End Property

        Public Shared ReadOnly Property Misi As String
            Get
                Return Providers.DatabaseName(Providers.Misi)
            End Get
        End Property

    End Class

End Class
End Namespace
