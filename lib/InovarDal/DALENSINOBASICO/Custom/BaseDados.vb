Namespace DALENSINOBASICO
''' <summary>
''' The connection to the basic-education database that callers pass to SQL.Q as DALENSINOBASICO.DB_NAME (and, for
''' the vocational tables, which live there too, as BdVocacional).
''' </summary>
Public Module BaseDados

    Public ReadOnly Property DB_NAME As String
        Get
            Return SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico
        End Get
    End Property

    Public ReadOnly Property BdVocacional As String
        Get
            Return SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico
        End Get
    End Property

End Module
End Namespace
