Imports Newtonsoft.Json

Namespace DataWareHouseV2
    ''' <summary>How a warehouse is written as text (JSON).</summary>
    Public NotInheritable Class FilesDataWareHouse

        Private Sub New()
        End Sub

        ''' <summary>The serializer of a warehouse: references met again are left out.</summary>
        Public Shared ReadOnly Property DwhSerializer As JsonSerializer
            Get
                Return JsonSerializer.Create(New JsonSerializerSettings With {.ReferenceLoopHandling = ReferenceLoopHandling.Ignore})
            End Get
        End Property

    End Class
End Namespace
