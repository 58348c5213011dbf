' Lists imports of 9th-grade exams. GetLog turns each stored record of the ImportacaoExames9ano
' type into a DTOLog that carries the author, time and IP. Every entry gets the same fixed
' description.
Imports ServiceStack.Text

Namespace EnsinoBasico.Log
Class Exames9anoImportados
    Implements ILogType

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ImportacaoExames9ano
        End Get
    End Property

    Public ReadOnly Property Filters As API.Filtro()
        Get
            ' The filter list is empty, so this log type offers no filters.
            Return New API.Filtro() {}
        End Get
    End Property

    Friend Class DTO
        Property Descricao As String
    End Class

    Public Class DTOLog
        Implements I

        Friend ReadOnly Property Data As New DTO

        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn

        Public Function FriendlyID() As String Implements I.FriendlyID
            ' Joining a single value returns Descricao unchanged.
            Return String.Join(", ", {_Data.Descricao})
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            Return TypeSerializer.Dump(_Data)
        End Function

        Property IP As String Implements I.IP
    End Class


    ''' <summary>
    ''' The query is never read, so no filtering happens. The stored payload is never parsed either.
    ''' </summary>
    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim o As New List(Of I)
        Dim s1 = New LogService("", "")
        For Each l In (API.ListarTipos(Me.LogType))
            For Each j In s1.GetLogWithDetails(l)
                Dim x As New DTOLog With {
                    .CreatedBy = j.CreatedBy,
                    .CreatedOn = j.CreatedOn,
                    .IP = j.IP}
                ' Data is read-only, but its Descricao field can still be set after construction.
                x.Data.Descricao = "Importação de exames 9º ano"
                o.Add(x)
            Next
        Next
        ' Entries come back in the order the service yields them and are not sorted by date.
        Return o
    End Function

End Class
End Namespace
