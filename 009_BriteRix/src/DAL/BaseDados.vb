Imports SubSonic

Namespace DAL
    ''' <summary>
    ''' The connection to the professional-courses database that callers pass to SQL.Q as DAL.DB_NAME.
    ''' </summary>
    Public Module BaseDados
        Public ReadOnly Property DB_NAME As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property
    End Module
End Namespace
