Imports SubSonic

Namespace DALIDENT
''' <summary>
''' The identification database as callers name it beside the records: DALIDENT.DB_NAME is the connection
''' string they pass to SQL.Q, DALIDENT.Schema the schema of a table for SQL they write themselves.
''' </summary>
Public Module DALIDENTBaseDados

    Public ReadOnly Property DB_NAME As String
        Get
            Return DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        End Get
    End Property

    Public Class Schema
        Public Shared ReadOnly Property IdentAluno As TableSchema.Table
            Get
                Return DALIDENT.IdentAluno.Schema
            End Get
        End Property
    End Class

End Module
End Namespace
